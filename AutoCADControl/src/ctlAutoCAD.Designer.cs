namespace AutoCADControl
{
    partial class ctlAutoCAD
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ctlAutoCAD));
            this.acadPicture = new System.Windows.Forms.PictureBox();
            this.SuspendLayout();
            // 
            // acadPicture
            // 
            this.acadPicture.Dock = System.Windows.Forms.DockStyle.Fill;
            this.acadPicture.Location = new System.Drawing.Point(0, 0);
            this.acadPicture.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.acadPicture.Name = "acadPicture";
            this.acadPicture.Size = new System.Drawing.Size(150, 58);
            this.acadPicture.TabIndex = 0;
            this.acadPicture.TabStop = false;
            // 
            // ctlAutoCAD
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 15F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.acadPicture);
            this.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.Name = "ctlAutoCAD";
            this.Size = new System.Drawing.Size(150, 58);
            this.Load += new System.EventHandler(this.AcadCtl_Load);
            this.ResumeLayout(false);

        }

        #endregion

        internal System.Windows.Forms.PictureBox acadPicture;
    }
}
