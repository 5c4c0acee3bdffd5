/*
 * Shows a grid of captioned images, drawn on a double-buffered picture box that fills the user
 * control, and lets the user filter, select and move through the tiles. Entries (ID, search
 * string, caption, encoded image bytes) live in mImageData. UpdateFilteredImages decodes the
 * entries that pass the filter into mFilteredImages and builds Items, a parallel list of
 * ListViewItem objects that holds each tile's caption, ID and selection flag; painting,
 * hit-testing and keyboard moves all assume both lists share indices. The canvas is made as tall
 * as the rows it needs, so the control's AutoScroll scrolls it, and one row is the control's
 * visible height divided by Rows. Adding entries does not rebuild the grid; setting Filter or
 * calling UpdateFilteredImages does.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace ImageListControl
{
    /// <summary>
    /// One record in the control: a numeric ID, a search key, the caption drawn under the tile, and
    /// encoded image bytes that are decoded again on every rebuild.
    /// </summary>
    public class ImageEntry
    {
        public int ID;
        public string SearchString;
        public string DisplayString;
        public byte[] ImageData;

        public ImageEntry(int id, string searchString, string displayString, byte[] imageData)
        {
            ID = id;
            SearchString = searchString;
            DisplayString = displayString;
            ImageData = imageData;
        }

        /// <summary>
        /// Requires a non-negative ID and non-empty search and display strings; ImageData is not
        /// checked here. Only AddItem(ImageEntry) calls it.
        /// </summary>
        public bool Valid()
        {
            if (ID < 0)
            {
                return false;
            }
            else if (SearchString == null || SearchString == "")
            {
                return false;
            }
            else if (DisplayString == null || DisplayString == "")
            {
                return false;
            }
            return true;
        }
    }

    /// <summary>
    /// Carries the selection anchor and end as positions in the filtered grid (Items), not as
    /// positions in mImageData.
    /// </summary>
    public class ImageListEventArgs : EventArgs
    {
        private int m_StartIndex = -1;
        private int m_EndIndex = -1;

        public ImageListEventArgs(int iStartIndex, int iEndIndex)
        {
            m_EndIndex = iEndIndex;
            m_StartIndex = iStartIndex;
        }

        public int StartIndex
        {
            get{return m_StartIndex;}
        }

        public int EndIndex
        {
            get { return m_EndIndex; }
        }
    }

    public partial class ctlImageList : UserControl
    {

        public delegate void SelectedIndexChangedHandler(object sender, ImageListEventArgs e);
        /// <summary>
        /// Raised after a mouse click on a tile or an arrow key that moves the selection;
        /// ClearSelection and SelectFirstImage do not raise it.
        /// </summary>
        public event SelectedIndexChangedHandler SelectedIndexChanged;

        /// <summary>
        /// Every entry, in insertion order or as reordered by SetItemIndex; the grid shows these in
        /// this order.
        /// </summary>
        private List<ImageEntry> mImageData = new List<ImageEntry>();
        /// <summary>
        /// Decoded images of the entries that passed the filter, index-aligned with Items; the
        /// control owns them and disposes them on each rebuild and on reset.
        /// </summary>
        private List<Image> mFilteredImages = new List<Image>();
        /// <summary>
        /// Stored lowercased; an empty string lets every entry through.
        /// </summary>
        private string mFilter;
        /// <summary>
        /// Set for the duration of a rebuild, so the resize events fired by changing mCanvas.Height
        /// during it do not start a nested rebuild.
        /// </summary>
        private bool mUpdatingFilteredImages = false;
        private int mRows;
        private int mColumns;
        /// <summary>
        /// Anchor and end of the selection as indices into Items, -1 when nothing has been chosen
        /// yet; shift-click selects the range between them.
        /// </summary>
        private int mSelectionStartIndex = -1;
        private int mSelectionEndIndex = -1;

        public string Filter
        {
            get { return mFilter; }
            // A null or empty value becomes "", then the grid is rebuilt and repainted at once.
            set
            {
                if (string.IsNullOrEmpty(value))
                    mFilter = "";
                else
                    mFilter = value.ToLower();
                UpdateFilteredImages();
                mCanvas.Invalidate();
            }
        }

        /// <summary>
        /// Moves the first entry whose search string matches exactly to position index, counted
        /// after it has been taken out; e.g. [A,B,C,D,E] with B moved to 3 gives [A,C,D,B,E]. Index
        /// must lie within 0..Count-1 for List.Insert. No match leaves everything unchanged.
        /// </summary>
        public void SetItemIndex(int index, string searchString)
        {
            int oldIndex = -1;
            for (int i = 0; i < mImageData.Count; i++)
            {
                if (mImageData[i].SearchString == searchString)
                {
                    oldIndex = i;
                    break;
                }
            }
            if (oldIndex >= 0)
            {
                ImageEntry temp = mImageData[oldIndex];
                mImageData.Remove(mImageData[oldIndex]);
                mImageData.Insert(index, temp);

                UpdateFilteredImages();
                mCanvas.Invalidate();
            }
        }

        /// <summary>
        /// Rejects a duplicate ID but does not call Valid; the new tile appears only after the next
        /// rebuild.
        /// </summary>
        public bool AddItem(int id, string searchString, string displayString, byte[] imageData)
        {
            if (mImageData.Any(i => i.ID == id))
                return false;
            mImageData.Add(new ImageEntry(id, searchString, displayString, imageData));
            return true;
        }

        /// <summary>
        /// Checks Valid but, unlike the other overload, does not look for a duplicate ID.
        /// </summary>
        public bool AddItem(ImageEntry ie)
        {
            if (ie == null || !ie.Valid())
                return false;
            mImageData.Add(ie);
            return true;
        }

        /// <summary>
        /// Removes only the first entry whose search string matches exactly, case included, then
        /// rebuilds the grid.
        /// </summary>
        public void RemoveItem(string sSearchString)
        {
            int index = -1;

            for (int i = 0; i < mImageData.Count; i++)
            {
                if (mImageData[i].SearchString == sSearchString)
                {
                    index = i;
                    break;
                }
            }
            if (index >= 0)
            {
                mImageData.Remove(mImageData[index]);
                UpdateFilteredImages();
            }
        }

        public int Count()
        {
            if (mImageData != null)
            {
                return mImageData.Count;
            }
            return 0;
        }

        /// <summary>
        /// Compares case-insensitively, unlike the exact matches in RemoveItem and SetItemIndex.
        /// </summary>
        public bool ContainsEntry(string sSearch)
        {
            bool bFound = false;

            if (mImageData != null)
            {
                for (int i = 0; i < mImageData.Count; i++)
                {
                    ImageEntry ie = mImageData[i];
                    if (ie.SearchString.ToLower() == sSearch.ToLower())
                    {
                        bFound = true;
                        break;
                    }
                }
                return bFound;
            }
            return false;
        }

        /// <summary>
        /// Empties the control and disposes the decoded images; exceptions are swallowed and no
        /// selection event is raised.
        /// </summary>
        public void ResetControl()
        {
            try
            {
                // Items is cleared before the canvas height changes, so the resize handlers that
                // this may fire see no tiles and skip their rebuild.
                Items.Clear();
                mCanvas.Height = 0;
                mImageData = new List<ImageEntry>();
                mFilteredImages.ForEach(img => img.Dispose());
                mFilteredImages = new List<Image>();
                mFilter = "";
                mUpdatingFilteredImages = false;
                mSelectionStartIndex = -1;
                mSelectionEndIndex = -1;
            }
            catch { }
        }

        #region Event Raising

        /// <summary>
        /// Copies the handler to a local first, so a subscriber removed between the null check and
        /// the call cannot leave it null.
        /// </summary>
        private void RaiseEventSelectedIndexChanged()
        {
            SelectedIndexChangedHandler temp = SelectedIndexChanged;
            if (temp != null)
            {
                ImageListEventArgs e = new ImageListEventArgs(mSelectionStartIndex, mSelectionEndIndex);
                temp(this, e);
            }
        }

        #endregion

        /// <summary>
        /// Items must exist before Filter is set, because the Filter setter rebuilds and the
        /// rebuild clears Items. Selectable plus TabStop let the control itself take focus and
        /// receive arrow keys.
        /// </summary>
        public ctlImageList()
        {
            InitializeComponent();
            Items = new List<ListViewItem>();
            SetStyle(ControlStyles.Selectable, true);
            this.TabStop = true;
            this.AutoScroll = true;
            // With no entries yet, this rebuild only zeroes the canvas height.
            Filter = "";
            TextOnTop = false;
            TextHeight = 20;
            mColumns = 4;
            mRows = 5;
        }

        /// <summary>
        /// Tile height depends on the control's height and tile width on the canvas width, so a
        /// resize re-decodes every image; this is skipped when no tiles are shown or a rebuild is
        /// already running.
        /// </summary>
        private void mCanvas_Resize(object sender, EventArgs e)
        {
            if (!mUpdatingFilteredImages && Items.Count > 0)
            {
                UpdateFilteredImages();
                mCanvas.Invalidate();
            }
        }

        private void ctlImageList_Resize(object sender, EventArgs e)
        {
            if (!mUpdatingFilteredImages && Items.Count > 0)
            {
                UpdateFilteredImages();
                mCanvas.Invalidate();
            }
        }

        /// <summary>
        /// The tiles are drawn on the child canvas, so it is refreshed as well.
        /// </summary>
        public override void Refresh()
        {
            base.Refresh();
            mCanvas.Refresh();
        }

        /// <summary>
        /// Passes invalidation on to the canvas, so OnEnter and OnLeave also repaint the tiles.
        /// </summary>
        protected override void OnInvalidated(InvalidateEventArgs e)
        {
            base.OnInvalidated(e);
            mCanvas.Invalidate();
        }

        /// <summary>
        /// Tile width is canvas width / Columns and tile height is the control's visible height /
        /// Rows. E.g. canvas 600 wide with 4 columns gives 150, and height 390 with 5 rows gives
        /// 78, so tile 6 is (300, 78, 150, 78). With TextHeight 20 the image gets the 58-pixel part
        /// below the caption strip if TextOnTop, above it otherwise.
        /// </summary>
        private void mCanvas_Paint(object sender, PaintEventArgs e)
        {
            int ItemWidth = (int)(mCanvas.Width / (float)mColumns);
            int ItemHeight = (int)(this.Height / (float)mRows);

            for (int i = 0; i < mFilteredImages.Count; i++)
            {
                Rectangle ri = new Rectangle((i % mColumns) * ItemWidth, (i / mColumns) * ItemHeight, ItemWidth, ItemHeight);
                Rectangle rd = ri;
                rd.Height -= TextHeight;
                if (TextOnTop)
                    rd.Y += TextHeight;
                // Only tiles touching the clip rectangle are drawn, so a scroll or partial
                // invalidate repaints few tiles.
                if (ri.IntersectsWith(e.ClipRectangle))
                {
                    Image img = mFilteredImages[i];
                    Rectangle rDraw = GetFittingRectangle(img.Size, rd);

                    e.Graphics.DrawImage(mFilteredImages[i], rDraw);
                    using (StringFormat sf = new StringFormat())
                    {
                        sf.Alignment = StringAlignment.Center;
                        sf.LineAlignment = StringAlignment.Center;
                        int top = TextOnTop ? ri.Top : ri.Bottom - TextHeight;
                        // Items[i] describes the same tile as mFilteredImages[i]; the caption and
                        // the selection flag come from it.
                        if (Items[i].Selected)
                        {
                            // ri.Width equals ItemWidth, so the offset is zero and the highlight
                            // spans the whole caption strip.
                            e.Graphics.FillRectangle(SystemBrushes.Highlight, new RectangleF(ri.Left + (ri.Width - ItemWidth) / 2, top, ItemWidth, TextHeight));
                            e.Graphics.DrawString(Items[i].Text, this.Font, SystemBrushes.HighlightText, new Rectangle(ri.Left, top, ri.Width, TextHeight), sf);
                        }
                        else
                        {
                            using (SolidBrush sb = new SolidBrush(this.ForeColor))
                            {
                                e.Graphics.DrawString(Items[i].Text, this.Font, sb, new Rectangle(ri.Left, top, ri.Width, TextHeight), sf);
                            }
                        }
                    }
                    using (Pen pn = new Pen(BorderColor, BorderThickness))
                    {
                        e.Graphics.DrawRectangle(pn, ri);
                    }
                }
            }
        }

        #region Properties

        /// <summary>
        /// The properties below are plain stores; TextOnTop, TextHeight, BorderColor and
        /// BorderThickness are read only at paint time and their setters do not repaint.
        /// </summary>
        private Color mBorderColor;
        public Color BorderColor
        {
            get { return mBorderColor; }
            set { mBorderColor = value; }
        }

        private float mBorderThickness;
        public float BorderThickness
        {
            get { return mBorderThickness; }
            set { mBorderThickness = value; }
        }

        private bool mGenerateThumbs;
        public bool GenerateThumbs
        {
            get { return mGenerateThumbs; }
            set { mGenerateThumbs = value; }
        }

        private Size mTileSize;
        public Size TileSize
        {
            get { return mTileSize; }
            set { mTileSize = value; }
        }

        private bool mTextOnTop;
        public bool TextOnTop
        {
            get { return mTextOnTop; }
            set { mTextOnTop = value; }
        }

        private int mTextHeight;
        public int TextHeight
        {
            get { return mTextHeight; }
            set { mTextHeight = value; }
        }

        #endregion

        #region Private Methods

        private List<ListViewItem> mItems;
        /// <summary>
        /// One ListViewItem per shown tile: Text is the caption, Name the entry's ID as a string,
        /// ImageIndex its grid position and Selected its selection state. The items belong to no
        /// ListView.
        /// </summary>
        private List<ListViewItem> Items
        {
            get { return mItems; }
            set { mItems = value; }
        }

        /// <summary>
        /// Accepts 1 to 50 and resizes the canvas to the rows needed. E.g. 10 tiles in 4 columns
        /// need 3 rows; with the control 390 high and Rows 5 the canvas becomes 390 * 3 / 5 = 234.
        /// </summary>
        public int Rows
        {
            get { return this.mRows; }
            set
            {
                if (value > 0 && value < 51)
                {
                    mRows = value;
                    mCanvas.Height = (int)(this.Height * (Math.Ceiling((double)this.Items.Count / mColumns) / mRows));
                    this.mCanvas.Invalidate();
                }
                else
                {
                    throw new ArgumentOutOfRangeException("Value must be between 1 and 50 (both inclusive).");
                }
            }
        }

        /// <summary>
        /// Same range and canvas-height rule as Rows; the tiles are placed again at the next paint
        /// without a rebuild.
        /// </summary>
        public int Columns
        {
            get { return this.mColumns; }
            set
            {
                if (value > 0 && value < 51)
                {
                    mColumns = value;
                    mCanvas.Height = (int)(this.Height * (Math.Ceiling((double)this.Items.Count / mColumns) / mRows));
                    this.mCanvas.Invalidate();
                }
                else
                {
                    throw new ArgumentOutOfRangeException("Value must be between 1 and 50 (both inclusive).");
                }
            }
        }

        /// <summary>
        /// Rebuilds the decoded images and Items from mImageData and the current filter. A call
        /// made while a rebuild is running only zeroes the canvas height; with no entries the old
        /// tiles are disposed and cleared.
        /// </summary>
        public void UpdateFilteredImages()
        {
            if (mUpdatingFilteredImages || mImageData == null || mImageData.Count == 0)
            {
                // Outside a rebuild, the tiles of the last entries go with them.
                if (!mUpdatingFilteredImages)
                {
                    mFilteredImages.ForEach(img => img.Dispose());
                    mFilteredImages.Clear();
                    Items.Clear();
                }
                mCanvas.Height = 0;
                return;
            }
            // The guard is set before anything changes the canvas height, since each change can
            // fire mCanvas_Resize.
            mUpdatingFilteredImages = true;
            try
            {
                foreach (Image image in mFilteredImages)
                {
                    image.Dispose();
                }
                mFilteredImages.Clear();
                Items.Clear();

                int itemIndex = 0;

                try
                {
                    if (mImageData != null && mImageData.Count > 0)
                    {
                        for (int i = 0; i < mImageData.Count; i++)
                        {
                            // The caption is lowercased before the test against the lowercased
                            // filter, while the search string is tested as stored.
                            if (string.IsNullOrEmpty(mFilter) == true || mImageData[i].DisplayString.ToLower().Contains(mFilter) || mImageData[i].SearchString.Contains(mFilter))
                            {
                                using (System.IO.MemoryStream ms = new System.IO.MemoryStream(mImageData[i].ImageData, false))
                                {
                                    Image img = Image.FromStream(ms);
                                    if (GenerateThumbs)
                                    {
                                        // Thumbnails are 200 pixels wide and keep the aspect
                                        // ratio, e.g. 800x600 becomes 200x150.
                                        Image imgThumb = img.GetThumbnailImage(200, (int)(200f * ((float)img.Height / (float)img.Width)), null, IntPtr.Zero);
                                        img.Dispose();
                                        mFilteredImages.Add(imgThumb);
                                    }
                                    else
                                    {
                                        // A copy, since the image would need the stream, which
                                        // closes below.
                                        mFilteredImages.Add(new Bitmap(img));
                                        img.Dispose();
                                    }
                                    // ImageIndex is the tile's position in the filtered grid,
                                    // which SelectedIndices returns.
                                    ListViewItem ivi = new ListViewItem(mImageData[i].DisplayString, itemIndex++);
                                    ivi.Name = mImageData[i].ID.ToString();
                                    Items.Add(ivi);
                                    // The canvas grows as tiles are added: 10 tiles, 4 columns,
                                    // height 390 and 5 rows give 3 * 78 = 234.
                                    mCanvas.Height = (int)(Math.Ceiling((double)Items.Count / mColumns) * (this.Height / (double)mRows));
                                }
                            }
                        }
                    }
                }
                catch (Exception err)
                {
                    // A failed decode ends the loop; tiles added before it stay, and the message
                    // is shown to the user.
                    MessageBox.Show("There was an error while trying to update images. The error message is: " + err.Message);
                }
            }
            finally
            {
                // Both selection indices become 0 while no item is marked Selected, so the next
                // arrow key starts from tile 0.
                mUpdatingFilteredImages = false;
                mSelectionStartIndex = 0;
                mSelectionEndIndex = 0;
            }
        }

        /// <summary>
        /// Counts the entries that pass the same filter test as the rebuild, without decoding any
        /// image.
        /// </summary>
        private int GetQualifyingRecordsCount()
        {
            if (mImageData == null)
                return 0;
            if (string.IsNullOrEmpty(mFilter))
                return mImageData.Count;
            int count = 0;
            for (int i = 0; i < mImageData.Count; i++)
            {
                if (mImageData[i].DisplayString.ToLower().Contains(mFilter) || mImageData[i].SearchString.Contains(mFilter))
                    count++;
            }
            return count;
        }

        /// <summary>
        /// Scales the image by the smaller of the two ratios and centers it in the box. E.g.
        /// 400x200 in (0, 0, 150, 58): hfit 0.375, vfit 0.29, so 116x58 drawn at x = 17.
        /// </summary>
        private Rectangle GetFittingRectangle(Size img, Rectangle box)
        {
            float hfit = (float)box.Width / (float)img.Width;
            float vfit = (float)box.Height / (float)img.Height;
            double bestfit = Math.Min(hfit, vfit);

            float width = (float)(img.Width * bestfit);
            float height = (float)(img.Height * bestfit);
            return new Rectangle((int)(box.Left + (box.Width - width) / 2), (int)(box.Top + (box.Height - height) / 2), (int)width, (int)height);
        }

        #endregion

        #region Mouse Events

        /// <summary>
        /// Focusing the control first lets later arrow keys reach OnKeyDown; clicks past the last
        /// tile are ignored.
        /// </summary>
        private void mCanvas_MouseDown(object sender, MouseEventArgs e)
        {
            this.Focus();
            // Row and column come from the visible grid size, as painted, e.g. height 400 with 5
            // rows and canvas width 600 with 4 columns: a click at (320, 170) gives row 2, column
            // 2, index 10. e.Y is in canvas coordinates, so scrolled rows count.
            int i = (int)Math.Floor(e.Y / (this.Height / (double)mRows));
            int j = (int)Math.Floor(e.X / (mCanvas.Width / (double)mColumns));

            int itemIndex = (i * mColumns) + j;
            if (itemIndex < Items.Count)
            {
                ListViewItem item = Items[itemIndex];

                // Ctrl toggles one tile and moves both anchor and end to it, leaving other tiles
                // selected.
                if ((ModifierKeys & Keys.Control) == Keys.Control)
                {
                    item.Selected = !item.Selected;
                    mSelectionStartIndex = itemIndex;
                    mSelectionEndIndex = itemIndex;
                }
                else if ((ModifierKeys & Keys.Shift) == Keys.Shift)
                {
                    // Shift keeps the anchor and selects every tile between it and the clicked
                    // one, e.g. anchor 2 and a click on 7 select 2 to 7.
                    Items.ForEach(delegate(ListViewItem listViewItem)
                    {
                        if (listViewItem.Selected)
                            listViewItem.Selected = false;
                    });
                    mSelectionEndIndex = itemIndex;
                    for (int k = Math.Min(mSelectionStartIndex, mSelectionEndIndex); k <= Math.Max(mSelectionStartIndex, mSelectionEndIndex); k++)
                        Items[k].Selected = true;
                }
                else
                {
                    // A plain click selects only the clicked tile and makes it both anchor and
                    // end.
                    Items.ForEach(delegate(ListViewItem listViewItem)
                    {
                        if (listViewItem.Selected)
                            listViewItem.Selected = false;
                    });
                    item.Selected = true;
                    mSelectionStartIndex = itemIndex;
                    mSelectionEndIndex = itemIndex;
                }

                // Raised for every click on a tile, even when the selection stays the same.
                RaiseEventSelectedIndexChanged();
                mCanvas.Invalidate();
            }
        }

        #endregion

        #region Keyboard Events

        /// <summary>
        /// Arrow keys, plain or with Shift, are claimed as input keys so they reach OnKeyDown
        /// instead of moving focus to another control.
        /// </summary>
        protected override bool IsInputKey(Keys keyData)
        {
            {
                switch (keyData)
                {
                    case Keys.Up:
                        return true;
                    case Keys.Down:
                        return true;
                    case Keys.Left:
                        return true;
                    case Keys.Right:
                        return true;
                    case Keys.Shift | Keys.Up:
                        return true;
                    case Keys.Shift | Keys.Down:
                        return true;
                    case Keys.Shift | Keys.Left:
                        return true;
                    case Keys.Shift | Keys.Right:
                        return true;
                    default:
                        break;
                }

                return base.IsInputKey(keyData);
            }
        }

        /// <summary>
        /// Repaints so OnPaint can draw or drop the focus rectangle.
        /// </summary>
        protected override void OnEnter(EventArgs e)
        {
            this.Invalidate();
            base.OnEnter(e);
        }

        protected override void OnLeave(EventArgs e)
        {
            this.Invalidate();
            base.OnLeave(e);
        }

        /// <summary>
        /// This member overrides <see cref="Control.OnPaint"/>.
        /// </summary>
        protected override void OnPaint(PaintEventArgs pe)
        {
            // The focus rectangle is drawn 2 pixels inside the client area.
            base.OnPaint(pe);

            // Draw focus rectangle if needed
            if (this.Focused == true)
            {
                Rectangle rect = this.ClientRectangle;
                rect.Inflate(-2, -2);
                ControlPaint.DrawFocusRectangle(pe.Graphics, rect);
            }
        }

        /// <summary>
        /// Arrow keys move a single selection: Left and Right step through the list and wrap across
        /// row ends, while Up and Down jump by Columns. Shift gives no range here, as only KeyCode
        /// is tested. Left and Right clear every selected tile; Up and Down clear only the tile
        /// being left.
        /// </summary>
        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            bool selectionChanged = false;
            if (Items.Count > 0)
            {
                if (e.KeyCode == Keys.Left || e.KeyCode == Keys.Right || e.KeyCode == Keys.Up || e.KeyCode == Keys.Down)
                {
                    // With no selection yet both indices start at 0, so the first Right selects
                    // tile 1.
                    if (mSelectionStartIndex < 0 || mSelectionEndIndex < 0)
                    {
                        mSelectionStartIndex = 0;
                        mSelectionEndIndex = 0;
                    }

                    switch (e.KeyCode)
                    {
                        case Keys.Left:
                            if (mSelectionEndIndex > 0)
                            {
                                Items.ForEach(delegate(ListViewItem i)
                                {
                                    if (i.Selected)
                                        i.Selected = false;
                                });
                                mSelectionEndIndex--;
                                mSelectionStartIndex = mSelectionEndIndex;
                                Items[mSelectionStartIndex].Selected = true;
                                selectionChanged = true;
                            }
                            break;

                        case Keys.Right:
                            if (mSelectionEndIndex < Items.Count - 1)
                            {
                                Items.ForEach(delegate(ListViewItem i)
                                {
                                    if (i.Selected)
                                        i.Selected = false;
                                });
                                mSelectionEndIndex++;
                                mSelectionStartIndex = mSelectionEndIndex;
                                Items[mSelectionStartIndex].Selected = true;
                                selectionChanged = true;
                            }
                            break;

                        case Keys.Up:
                            // Up works from the second row on; with 4 columns, index 5 moves to 1.
                            if (mSelectionEndIndex >= mColumns)
                            {
                                Items[mSelectionStartIndex].Selected = false;
                                mSelectionEndIndex = mSelectionEndIndex - mColumns;
                                mSelectionStartIndex = mSelectionEndIndex;
                                Items[mSelectionStartIndex].Selected = true;
                                selectionChanged = true;
                            }
                            break;

                        case Keys.Down:
                            // Down moves only while a later row holds a tile. With 10 items in
                            // 4 columns, index 6 moves to min(10, 9) = 9; the last row stays.
                            if (mSelectionStartIndex / mColumns < (Items.Count - 1) / mColumns)
                            {
                                Items[mSelectionStartIndex].Selected = false;
                                mSelectionEndIndex = Math.Min(mSelectionStartIndex + mColumns, Items.Count - 1);
                                mSelectionStartIndex = mSelectionEndIndex;
                                Items[mSelectionStartIndex].Selected = true;
                                selectionChanged = true;
                            }
                            break;
                    }

                    // The canvas is repainted before subscribers hear of the change.
                    if (selectionChanged)
                    {
                        mCanvas.Invalidate();
                        RaiseEventSelectedIndexChanged();
                    }
                }
            }
        }

        #endregion

        public string[] SelectedIDs
        {
            get
            {
                // IDs come from the ListViewItem names, in grid order.
                return (from i in Items where i.Selected select i.Name).ToArray();
            }
        }

        public int[] SelectedIndices
        {
            get
            {
                // These are grid positions, which differ from mImageData positions whenever a
                // filter hides entries.
                return (from i in Items where i.Selected select i.ImageIndex).ToArray();
            }
        }

        public void ClearSelection()
        {
            // Leaves the anchor and end indices as they were, and neither repaints nor raises
            // SelectedIndexChanged.
            Items.ForEach(i => i.Selected = false);
        }

        public void SelectFirstImage()
        {
            // Marks tile 0 without moving the anchor, repainting or raising the event.
            this.ClearSelection();

            if (Items.Count > 0)
                Items[0].Selected = true;
        }

        // Event handlers for propagating events from the canvas PictureBox

        private void mCanvas_Click(object sender, EventArgs e)
        {
            // The canvas covers the whole control, so its Click and DoubleClick are passed on as
            // the control's own events.
            this.OnClick(e);
        }

        private void mCanvas_DoubleClick(object sender, EventArgs e)
        {
            this.OnDoubleClick(e);
        }

        /// <summary>
        /// A click focuses the control itself, as the canvas takes no focus; either counts, so
        /// OnPaint's focus rectangle follows the focus.
        /// </summary>
        public override bool Focused
        {
            get { return base.Focused || mCanvas.Focused; }
        }
    }

    /// <summary>
    /// Turn on double buffering of the picture box to reduce flickering when drawing the tiles
    /// </summary>
    class DoubleBufferedPictureBox : PictureBox
    {
        public DoubleBufferedPictureBox()
        {
            this.DoubleBuffered = true;
        }
    }
}
