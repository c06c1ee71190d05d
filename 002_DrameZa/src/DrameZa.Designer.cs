namespace DrameZa
{
    partial class DrameZa
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.lbCopyRight = new System.Windows.Forms.Label();
            this.tmrPolling = new System.Windows.Forms.Timer(this.components);
            this.SuspendLayout();
            // 
            // lbCopyRight
            // 
            this.lbCopyRight.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lbCopyRight.Name = "lbCopyRight";
            this.lbCopyRight.TabIndex = 0;
            this.lbCopyRight.Text = "DrameZa";
            this.lbCopyRight.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // tmrPolling
            // 
            this.tmrPolling.Interval = 1000;
            this.tmrPolling.Tick += new System.EventHandler(this.tmrPolling_Tick);
            // 
            // DrameZa
            // 
            this.ClientSize = new System.Drawing.Size(400, 120);
            this.Controls.Add(this.lbCopyRight);
            this.Name = "DrameZa";
            this.Text = "DrameZa";
            this.Load += new System.EventHandler(this.DrameZa_Load);
            this.ResumeLayout(false);

        }

        #endregion

        internal System.Windows.Forms.Label lbCopyRight;
        internal System.Windows.Forms.Timer tmrPolling;
    }
}
