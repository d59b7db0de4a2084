namespace SybeTia.UpdateFollowUp
{
    partial class UpdateFollowUpUI
    {
        /// <summary>
        ///  Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        ///  Clean up any resources being used.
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
        ///  Required method for Designer support - do not modify
        ///  the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
           this.lblStatus = new System.Windows.Forms.Label();
            this.progressBarInstall = new System.Windows.Forms.ProgressBar();
            this.lblProgramTitle = new System.Windows.Forms.Label();
            this.SuspendLayout();
            this.lblStatus.Dock = System.Windows.Forms.DockStyle.Top;
            this.lblStatus.Location = new System.Drawing.Point(0, 35);
            this.lblStatus.Margin = new System.Windows.Forms.Padding(0);
            this.lblStatus.Name = "lblStatus";
            this.lblStatus.Padding = new System.Windows.Forms.Padding(3);
            this.lblStatus.Size = new System.Drawing.Size(414, 24);
            this.lblStatus.TabIndex = 1;
            this.lblStatus.Text = "Waiting for updater...";
            // 
            // progressBarInstall
            // 
            this.progressBarInstall.Location = new System.Drawing.Point(14, 70);
            this.progressBarInstall.Margin = new System.Windows.Forms.Padding(10);
            this.progressBarInstall.Name = "progressBarInstall";
            this.progressBarInstall.Size = new System.Drawing.Size(381, 20);
            this.progressBarInstall.Style = System.Windows.Forms.ProgressBarStyle.Continuous;
            this.progressBarInstall.TabIndex = 0;
            this.lblProgramTitle.Dock = System.Windows.Forms.DockStyle.Top;
            this.lblProgramTitle.Font = new System.Drawing.Font("Segoe UI Semibold", 11.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblProgramTitle.Location = new System.Drawing.Point(0, 0);
            this.lblProgramTitle.Margin = new System.Windows.Forms.Padding(0);
            this.lblProgramTitle.Name = "lblProgramTitle";
            this.lblProgramTitle.Padding = new System.Windows.Forms.Padding(3);
            this.lblProgramTitle.Size = new System.Drawing.Size(414, 35);
            this.lblProgramTitle.TabIndex = 2;
            this.lblProgramTitle.Text = "SybeTia Update FollowUp";
            // 
            // UpdateFollowUpUI
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 15F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(414, 109);
            this.Controls.Add(this.progressBarInstall);
            this.Controls.Add(this.lblStatus);
            this.Controls.Add(this.lblProgramTitle);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "UpdateFollowUpUI";
            this.ShowIcon = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "SybeTia Update";
            this.TopMost = true;
            this.Load += new System.EventHandler(this.UpdateFollowUpUI_Load);
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.Label lblStatus;
        private System.Windows.Forms.ProgressBar progressBarInstall;
        private System.Windows.Forms.Label lblProgramTitle;
    }
}
