/*
 * A fixed-size Windows Forms tool window titled "Please wait..." that shows a progress bar between
 * a public Label and a note saying the action cannot be canceled; callers fill in the Label and
 * ProgressBar.
 */
namespace CyraVik.WPF.Extended.SSIWaitIndicator {
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;

    public class SSIWaitIndicator : Form {
        private System.ComponentModel.IContainer components = null;
        public ProgressBar ProgressBar;
        public Label Label;
        public Label label1;
        public Action<object> LoadingAction { get; set; }

        public SSIWaitIndicator() {
            this.InitializeComponent();
        }

        /// <summary>
        /// Disposes the designer's component container, if one was created, along with the form.
        /// </summary>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Controls sit at absolute positions in a 430 by 104 client area. AutoScaleMode.Font
        /// rescales them when the actual font differs from the 6 by 13 design size.
        /// </summary>
        private void InitializeComponent() {
            this.ProgressBar = new System.Windows.Forms.ProgressBar();
            this.Label = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // ProgressBar
            // 
            this.ProgressBar.Location = new System.Drawing.Point(12, 55);
            this.ProgressBar.Name = "ProgressBar";
            this.ProgressBar.Size = new System.Drawing.Size(406, 23);
            this.ProgressBar.TabIndex = 0;
            // 
            // Label
            // 
            this.Label.AutoSize = true;
            this.Label.Location = new System.Drawing.Point(12, 23);
            this.Label.Name = "Label";
            this.Label.Size = new System.Drawing.Size(35, 13);
            this.Label.TabIndex = 1;
            this.Label.Text = "label1";
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(9, 82);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(163, 13);
            this.label1.TabIndex = 2;
            this.label1.Text = "This action cannot be canceled. ";
            // 
            // SSIWaitIndicator
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(430, 104);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.Label);
            this.Controls.Add(this.ProgressBar);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = "SSIWaitIndicator";
            this.Text = "Please wait...";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
