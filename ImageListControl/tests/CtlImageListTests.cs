/*
 * Drives a ctlImageList on a visible form almost entirely through reflection: private fields and
 * properties are read by name, mouse presses go straight to the inner canvas's OnMouseDown, and
 * keys pass through PreProcessMessage and then WndProc as a WM_KEYDOWN would. Shift and Ctrl are
 * faked by writing the X11 keyboard driver's key state table, so the tests need that driver type
 * to exist. Every SelectedIndexChanged is recorded in mEvents so tests can count events and read
 * the range each carries. Parallel runs are disabled because all tests share that static key table
 * and the message loop.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ImageListControl;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace ImageListControl.Tests
{
    /// <summary>
    /// The control (400x300, 4 columns and 5 rows: tiles of 100x60) sits on a shown form. Clicks go
    /// to its inner canvas, keys go through its own PreProcessMessage and WndProc.
    /// </summary>
    public class CtlImageListTests : IDisposable
    {
        /// <summary>
        /// Includes private and static members, needed both for the control's private fields and
        /// the driver's static Keyboard field.
        /// </summary>
        const BindingFlags Any = BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance | BindingFlags.Static;
        readonly Form mForm = new Form { ClientSize = new Size(420, 360) };
        /// <summary>
        /// Top = 40 keeps the control clear of the text box placed at the form's origin.
        /// </summary>
        readonly ctlImageList mCtl = new ctlImageList { Top = 40, Size = new Size(400, 300) };
        readonly Control mCanvas;
        readonly List<ImageListEventArgs> mEvents = new List<ImageListEventArgs>();

        public CtlImageListTests()
        {
            mForm.Controls.Add(new TextBox());
            mForm.Controls.Add(mCtl);
            // Clicks target the canvas so tile coordinates start at its own 0,0.
            mCanvas = (Control)Get(mCtl, "mCanvas");
            mCtl.SelectedIndexChanged += (s, e) => mEvents.Add(e);
            mForm.Show();
            // Pumps pending messages so handles exist and layout is done before any test runs.
            Application.DoEvents();
        }

        public void Dispose()
        {
            // Releases the modifiers in case a test failed between holding and releasing them, so
            // Shift or Ctrl cannot leak into the next test.
            HoldModifier(Keys.None);
            mForm.Close();
            mForm.Dispose();
        }

        static object Get(object o, string sName)
        {
            FieldInfo fi = o.GetType().GetField(sName, Any);
            // Falls back to a property when no field has the name; if neither exists, GetProperty
            // returns null and the call throws NullReferenceException.
            return fi != null ? fi.GetValue(o) : o.GetType().GetProperty(sName, Any).GetValue(o);
        }

        static byte[] Png(Color c, int w = 40, int h = 30)
        {
            using (Bitmap bmp = new Bitmap(w, h))
            using (Graphics g = Graphics.FromImage(bmp))
            using (MemoryStream ms = new MemoryStream())
            {
                g.Clear(c);
                bmp.Save(ms, ImageFormat.Png);
                return ms.ToArray();
            }
        }

        /// <summary>
        /// Tile i gets ID i + 1, search string "s" + i and caption "Item " + i; with ten tiles and
        /// four columns the rows hold tiles 0-3, 4-7 and 8-9.
        /// </summary>
        void AddTiles(int iCount)
        {
            for (int i = 0; i < iCount; i++)
                mCtl.AddItem(i + 1, "s" + i, "Item " + i, Png(Color.Red));
            mCtl.Filter = "";
        }

        string[] Tiles()
        {
            // Items holds the currently shown tiles in order, so their texts are the visible
            // captions.
            return ((List<ListViewItem>)Get(mCtl, "Items")).Select(i => i.Text).ToArray();
        }

        /// <summary>Mono's X11 driver keeps the held modifiers in a key state table.</summary>
        static void HoldModifier(Keys kMods)
        {
            object kbd = typeof(Control).Assembly.GetType("System.Windows.Forms.XplatUIX11").GetField("Keyboard", Any).GetValue(null);
            byte[] table = (byte[])Get(kbd, "key_state_table");
            // The table is indexed by key code; each modifier is set when requested and cleared
            // otherwise, so one call both presses and releases.
            table[(int)Keys.ShiftKey] = (byte)((kMods & Keys.Shift) != 0 ? 0x80 : 0);
            table[(int)Keys.ControlKey] = (byte)((kMods & Keys.Control) != 0 ? 0x80 : 0);
        }

        void Click(int iTile, Keys kMods = Keys.None)
        {
            HoldModifier(kMods);
            // Aims at the tile's centre: tile 6 is column 6 % 4 = 2 and row 6 / 4 = 1, giving
            // point (250, 90).
            MouseEventArgs e = new MouseEventArgs(MouseButtons.Left, 1, iTile % 4 * 100 + 50, iTile / 4 * 60 + 30, 0);
            typeof(Control).GetMethod("OnMouseDown", Any).Invoke(mCanvas, new object[] { e });
            HoldModifier(Keys.None);
        }

        void Press(Keys k)
        {
            // The key code travels in wParam.
            Message msg = Message.Create(mCtl.Handle, 0x100, (IntPtr)(int)k, IntPtr.Zero); // WM_KEYDOWN
            // A key consumed by PreProcessMessage is not delivered again; otherwise WndProc
            // receives it the way a normal message would arrive.
            if (!mCtl.PreProcessMessage(ref msg))
                typeof(Control).GetMethod("WndProc", Any).Invoke(mCtl, new object[] { msg });
        }

        // I1
        [Fact]
        public void Entries_AreAddedMovedRemovedAndReset()
        {
            Assert.True(mCtl.AddItem(1, "apple", "Apple", Png(Color.Red)));
            Assert.True(mCtl.AddItem(new ImageEntry(2, "pear", "Pear", Png(Color.Green))));
            Assert.True(mCtl.AddItem(3, "plum", "Plum", Png(Color.Blue)));
            mCtl.Filter = "";
            Assert.Equal(3, mCtl.Count());
            Assert.Equal(new[] { "Apple", "Pear", "Plum" }, Tiles());
            // Found though stored as "pear", so the lookup ignores case.
            Assert.True(mCtl.ContainsEntry("PEAR"));

            // Moves the entry with search string "plum" to position 0, shifting the others down
            // one.
            mCtl.SetItemIndex(0, "plum");
            Assert.Equal(new[] { "Plum", "Apple", "Pear" }, Tiles());

            mCtl.RemoveItem("apple");
            Assert.Equal(2, mCtl.Count());
            Assert.False(mCtl.ContainsEntry("apple"));
            Assert.Equal(new[] { "Plum", "Pear" }, Tiles());
            mCtl.RemoveItem("plum");
            // Selects the remaining tile so the next removal must also drop it from the selection.
            Click(0);
            mCtl.RemoveItem("pear");
            Assert.Empty(Tiles());
            Assert.Empty(mCtl.SelectedIDs);

            mCtl.ResetControl();
            Assert.Equal(0, mCtl.Count());
            Assert.Empty(Tiles());
        }

        [Fact]
        public void AddItem_RefusesADuplicateIdOrAnInvalidEntry()
        {
            Assert.True(mCtl.AddItem(1, "apple", "Apple", Png(Color.Red)));
            // Refused for reusing ID 1 even though the search string differs.
            Assert.False(mCtl.AddItem(1, "pear", "Pear", Png(Color.Red)));
            Assert.False(mCtl.AddItem(null));
            Assert.False(mCtl.AddItem(new ImageEntry(-1, "pear", "Pear", null)));
            Assert.False(mCtl.AddItem(new ImageEntry(2, "", "Pear", null)));
            Assert.False(mCtl.AddItem(new ImageEntry(2, "pear", null, null)));
            Assert.Equal(1, mCtl.Count());
        }

        // I2
        [Fact]
        public void Filter_NarrowsTheTilesByDisplayOrSearchString()
        {
            mCtl.AddItem(1, "fruit-1", "Red Apple", Png(Color.Red));
            mCtl.AddItem(2, "fruit-2", "Pear", Png(Color.Green));
            mCtl.AddItem(3, "tool-1", "Hammer", Png(Color.Gray));
            // Matches the caption "Red Apple" regardless of case, while "tool" below matches only
            // the search string "tool-1"; a null filter shows all three.
            mCtl.Filter = "APPLE";
            Assert.Equal(new[] { "Red Apple" }, Tiles());
            mCtl.Filter = "tool";
            Assert.Equal(new[] { "Hammer" }, Tiles());
            mCtl.Filter = null;
            Assert.Equal(3, Tiles().Length);
        }

        [Theory]
        [InlineData(0, false)]
        [InlineData(1, true)]
        [InlineData(50, true)]
        [InlineData(51, false)]
        public void RowsAndColumns_TakeOneToFifty(int iValue, bool bTaken)
        {
            foreach (string sProp in new[] { "Rows", "Columns" })
            {
                // Setting through reflection wraps any setter exception in
                // TargetInvocationException, hence the check of InnerException below.
                Action set = () => typeof(ctlImageList).GetProperty(sProp).SetValue(mCtl, iValue);
                if (bTaken)
                {
                    set();
                    Assert.Equal(iValue, (int)Get(mCtl, sProp));
                }
                else
                    Assert.IsType<ArgumentOutOfRangeException>(Record.Exception(set).InnerException);
            }
        }

        [Fact]
        public void Tiles_ArePaintedAsThumbnailsWithCaptionsAndBorders()
        {
            mCtl.BorderColor = Color.Blue;
            mCtl.BorderThickness = 2;
            mCtl.GenerateThumbs = true;
            mCtl.AddItem(1, "a", "Item 0", Png(Color.Red, 400, 300));
            mCtl.AddItem(2, "b", "Item 1", Png(Color.Red));
            mCtl.Filter = "";
            // Selects the second tile so its highlight can be checked in the painted bitmap.
            Click(1);
            // With GenerateThumbs on, the 400x300 picture is stored as a 200x150 thumbnail.
            Assert.Equal(new Size(200, 150), ((List<Image>)Get(mCtl, "mFilteredImages"))[0].Size);

            using (Bitmap bmp = new Bitmap(400, 300))
            {
                mCanvas.DrawToBitmap(bmp, new Rectangle(Point.Empty, bmp.Size));
                Func<int, int, int> px = (x, y) => bmp.GetPixel(x, y).ToArgb();
                // Inside tile 0's picture; x = 100 below is the edge between columns 0 and 1,
                // where the 2-pixel border lies.
                Assert.Equal(Color.Red.ToArgb(), px(50, 20));
                Assert.Equal(Color.Blue.ToArgb(), px(100, 20));
                // Low in the selected tile 1, which is filled with the highlight colour, while the
                // same spot in unselected tile 0 shows the canvas background.
                Assert.Equal(SystemColors.Highlight.ToArgb(), px(105, 50));
                Assert.Equal(mCanvas.BackColor.ToArgb(), px(5, 50));
                // Some dark caption pixel must appear in rows 42-57 below the picture of tile 0.
                Assert.Contains(Enumerable.Range(20, 60), x => Enumerable.Range(42, 16).Any(y => bmp.GetPixel(x, y).GetBrightness() < 0.3));
            }
        }

        // I3
        [Fact]
        public void Selection_FollowsClickCtrlClickAndShiftClick()
        {
            AddTiles(10);
            // Selects tile 1, whose ID is "2".
            Click(1);
            Assert.Equal(new[] { "2" }, mCtl.SelectedIDs);
            Click(3, Keys.Control);
            Assert.Equal(new[] { 1, 3 }, mCtl.SelectedIndices);
            Click(3, Keys.Control);
            Assert.Equal(new[] { 1 }, mCtl.SelectedIndices);
            // The range runs from tile 3, the last clicked tile, even though that Ctrl-click
            // deselected it.
            Click(6, Keys.Shift);
            Assert.Equal(new[] { 3, 4, 5, 6 }, mCtl.SelectedIndices);
            Assert.Equal(new[] { "4", "5", "6", "7" }, mCtl.SelectedIDs);
            // The anchor stays at tile 3, so the range flips to 1-3.
            Click(1, Keys.Shift);
            Assert.Equal(new[] { 1, 2, 3 }, mCtl.SelectedIndices);
            Assert.Equal(5, mEvents.Count);
            // The event carries anchor then clicked tile, unsorted: start 3, end 1.
            Assert.Equal(3, mEvents[4].StartIndex);
            Assert.Equal(1, mEvents[4].EndIndex);
            // Tile 10 lands on an empty cell at (250, 150): no event and the selection stays.
            Click(10);
            Assert.Equal(5, mEvents.Count);
            Assert.Equal(new[] { 1, 2, 3 }, mCtl.SelectedIndices);
        }

        /// <summary>
        /// With ten tiles, Down from 6 or 7 stops at the last tile 9, Down from the last row stays
        /// put, and moves past any grid edge leave the selection unchanged.
        /// </summary>
        [Theory]
        [InlineData(10, 1, Keys.Right, 2)]
        [InlineData(10, 9, Keys.Right, 9)]
        [InlineData(10, 1, Keys.Left, 0)]
        [InlineData(10, 0, Keys.Left, 0)]
        [InlineData(10, 5, Keys.Up, 1)]
        [InlineData(10, 2, Keys.Up, 2)]
        [InlineData(10, 1, Keys.Down, 5)]
        [InlineData(10, 6, Keys.Down, 9)]
        [InlineData(10, 7, Keys.Down, 9)]
        [InlineData(10, 8, Keys.Down, 8)]
        [InlineData(8, 4, Keys.Down, 4)]
        [InlineData(4, 0, Keys.Down, 0)]
        public void ArrowKeys_MoveTheSelectionWithinTheGrid(int iCount, int iFrom, Keys kKey, int iTo)
        {
            AddTiles(iCount);
            Click(iFrom);
            mEvents.Clear();
            Press(kKey);
            Assert.Equal(new[] { iTo }, mCtl.SelectedIndices);
            // Exactly one event when the selection moved, none when it stayed.
            Assert.Equal(iTo == iFrom ? 0 : 1, mEvents.Count);
        }

        [Theory]
        [InlineData(3, 0, Keys.Left)]
        [InlineData(0, 9, Keys.Right)]
        [InlineData(5, 2, Keys.Up)]
        public void ArrowKeys_AfterAShiftRangeToTheEdge_KeepTheRange(int iAnchor, int iEnd, Keys kKey)
        {
            AddTiles(10);
            Click(iAnchor);
            // Extends from the anchor to a grid edge, so the next key points past that edge.
            Click(iEnd, Keys.Shift);
            int[] aRange = mCtl.SelectedIndices;
            Press(kKey);
            // The whole range survives instead of collapsing to one tile.
            Assert.Equal(aRange, mCtl.SelectedIndices);
        }

        [Fact]
        public void Keys_LeaveTheFormsCaption()
        {
            mForm.Text = "Search";
            AddTiles(3);
            Click(0);
            // An arrow key handled by the control must leave the form's caption as it was.
            Press(Keys.Right);
            Assert.Equal("Search", mForm.Text);
        }

        [Fact]
        public void ClearSelection_AndSelectFirstImage()
        {
            AddTiles(3);
            Click(2);
            mCtl.ClearSelection();
            Assert.Empty(mCtl.SelectedIDs);
            // Selects tile 0, whose ID is "1".
            mCtl.SelectFirstImage();
            Assert.Equal(new[] { "1" }, mCtl.SelectedIDs);
        }
    }
}
