/*
 * Builds a demo window in which eight generated letter pictures fill a ctlImageList grid, a text
 * box above narrows them and a label below reports the selection. Entries get IDs 1 to 8 and
 * search strings "tool-1" to "tool-8", so typing "tool" keeps every tile while part of a name
 * keeps fewer. Each edit of the box is pushed straight into the control's Filter, and each
 * selection change rebuilds the label from SelectedIDs and SelectedIndices.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using ImageListControl;

namespace ImageListControlExample
{
    /// <summary>A few picture tiles, a box that filters them and the selection shown below.</summary>
    public class ExampleForm : Form
    {
        /// <summary>
        /// Two rows of four columns hold exactly the eight entries added in the constructor.
        /// </summary>
        readonly ctlImageList mImages = new ctlImageList { Dock = DockStyle.Fill, Rows = 2, Columns = 4, BorderColor = Color.Gray, BorderThickness = 1 };
        readonly TextBox mFilter = new TextBox { Dock = DockStyle.Top };
        readonly Label mSelection = new Label { Dock = DockStyle.Bottom, Height = 24, Text = "Nothing selected" };

        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.Run(new ExampleForm());
        }

        public ExampleForm()
        {
            Text = "ctlImageList example: type to filter, click, Ctrl/Shift+click or use the arrows";
            ClientSize = new Size(640, 360);
            // The Fill control is added first because docking is laid out in reverse order of
            // addition, so the Top box and Bottom label take their strips before the grid takes
            // what is left.
            Controls.Add(mImages);
            Controls.Add(mFilter);
            Controls.Add(mSelection);

            string[] asNames = { "Hammer", "Wrench", "Drill", "Saw", "Pliers", "Tape Measure", "Level", "Screwdriver" };
            Color[] aColors = { Color.IndianRed, Color.SteelBlue, Color.SeaGreen, Color.Goldenrod };
            // Colours cycle by i % 4, so Hammer and Pliers are both IndianRed; each picture's
            // letter is the first character of its name.
            for (int i = 0; i < asNames.Length; i++)
                mImages.AddItem(i + 1, "tool-" + (i + 1), asNames[i], Picture(asNames[i].Substring(0, 1), aColors[i % aColors.Length]));
            // An empty filter keeps every entry, so all eight tiles show before anything is typed.
            mImages.Filter = "";

            mFilter.TextChanged += (s, e) => mImages.Filter = mFilter.Text;
            // Selecting the first and third tiles unfiltered gives "Selected IDs 1, 3  (tiles 0,
            // 2)", since tile i holds ID i + 1.
            mImages.SelectedIndexChanged += (s, e) => mSelection.Text = mImages.SelectedIDs.Length == 0 ? "Nothing selected"
                : "Selected IDs " + string.Join(", ", mImages.SelectedIDs) + "  (tiles " + string.Join(", ", mImages.SelectedIndices.Select(i => i.ToString())) + ")";
        }

        /// <summary>A coloured square with a letter, as PNG bytes, the way entries carry their pictures.</summary>
        static byte[] Picture(string sLetter, Color c)
        {
            using (Bitmap bmp = new Bitmap(64, 64))
            using (Graphics g = Graphics.FromImage(bmp))
            using (Font fnt = new Font(FontFamily.GenericSansSerif, 28, FontStyle.Bold))
            using (MemoryStream ms = new MemoryStream())
            {
                g.Clear(c);
                TextRenderer.DrawText(g, sLetter, fnt, new Rectangle(0, 0, 64, 64), Color.White);
                // Entries take encoded image bytes rather than a Bitmap, so the drawing is saved
                // as PNG into memory and copied out with ToArray before the stream is disposed.
                bmp.Save(ms, ImageFormat.Png);
                return ms.ToArray();
            }
        }
    }
}
