namespace JalviLio.WinForms
{
    partial class WinFormFindFilterSetup
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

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

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WinFormFindFilterSetup));
            this.ehWPF = new System.Windows.Forms.Integration.ElementHost();
            this.SuspendLayout();
            // 
            // ehWPF
            // 
            this.ehWPF.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ehWPF.Location = new System.Drawing.Point(0, 0);
            this.ehWPF.Name = "ehWPF";
            this.ehWPF.Size = new System.Drawing.Size(384, 173);
            this.ehWPF.TabIndex = 0;
            this.ehWPF.TabStop = false;
            this.ehWPF.Text = "elementHost1";
            this.ehWPF.Child = null;
            // 
            // WinFormFindFilterSetup
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(384, 173);
            this.Controls.Add(this.ehWPF);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MinimumSize = new System.Drawing.Size(350, 212);
            this.Name = "WinFormFindFilterSetup";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "BRASATEC Project Lookup Settings";
            this.Load += new System.EventHandler(this.WinFormFindFilterSetup_Load);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Integration.ElementHost ehWPF;
    }
}
