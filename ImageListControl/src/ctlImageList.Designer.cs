namespace ImageListControl
{
    partial class ctlImageList
    {
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.mCanvas = new ImageListControl.DoubleBufferedPictureBox();
            ((System.ComponentModel.ISupportInitialize)(this.mCanvas)).BeginInit();
            this.SuspendLayout();
            // 
            // mCanvas
            // 
            this.mCanvas.BackColor = System.Drawing.SystemColors.Control;
            this.mCanvas.Dock = System.Windows.Forms.DockStyle.Fill;
            this.mCanvas.Location = new System.Drawing.Point(0, 0);
            this.mCanvas.Margin = new System.Windows.Forms.Padding(0);
            this.mCanvas.Name = "mCanvas";
            this.mCanvas.Size = new System.Drawing.Size(600, 390);
            this.mCanvas.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage;
            this.mCanvas.TabIndex = 0;
            this.mCanvas.TabStop = false;
            this.mCanvas.Click += new System.EventHandler(this.mCanvas_Click);
            this.mCanvas.Paint += new System.Windows.Forms.PaintEventHandler(this.mCanvas_Paint);
            this.mCanvas.DoubleClick += new System.EventHandler(this.mCanvas_DoubleClick);
            this.mCanvas.MouseDown += new System.Windows.Forms.MouseEventHandler(this.mCanvas_MouseDown);
            this.mCanvas.Resize += new System.EventHandler(this.mCanvas_Resize);
            // 
            // ctlImageList
            // 
            this.Controls.Add(this.mCanvas);
            this.Name = "ctlImageList";
            this.Size = new System.Drawing.Size(600, 390);
            this.Resize += new System.EventHandler(this.ctlImageList_Resize);
            ((System.ComponentModel.ISupportInitialize)(this.mCanvas)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        #region Fields

        private global::System.ComponentModel.IContainer components = null;
        private DoubleBufferedPictureBox mCanvas;

        #endregion
    }
}
