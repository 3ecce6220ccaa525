namespace DownloadManager {
    using System;
    
    
    public partial class Form1 {
        
        private System.ComponentModel.IContainer components = null;
        
        private System.Windows.Forms.Button downloadButton;
        
        private System.Windows.Forms.ProgressBar downloadProgress;
        
        private System.Windows.Forms.Label progressLabel;
        
        private System.Windows.Forms.TextBox statusMessage;
        
        private System.Windows.Forms.Button setDownloadFolder;
        
        private System.Windows.Forms.TextBox downloadFolder;

        protected override void Dispose(bool disposing) {
            if ((disposing && (this.components != null))) {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }
        
        private void InitializeComponent() {
            this.downloadButton = new System.Windows.Forms.Button();
            this.downloadProgress = new System.Windows.Forms.ProgressBar();
            this.progressLabel = new System.Windows.Forms.Label();
            this.statusMessage = new System.Windows.Forms.TextBox();
            this.setDownloadFolder = new System.Windows.Forms.Button();
            this.downloadFolder = new System.Windows.Forms.TextBox();
            this.SuspendLayout();
            // 
            // downloadButton
            // 
            this.downloadButton.Location = new System.Drawing.Point(270, 122);
            this.downloadButton.Name = "downloadButton";
            this.downloadButton.Size = new System.Drawing.Size(93, 23);
            this.downloadButton.TabIndex = 2;
            this.downloadButton.Text = "Download Now";
            this.downloadButton.UseVisualStyleBackColor = true;
            this.downloadButton.Click += new System.EventHandler(this.btnDownload_Click);
            // 
            // downloadProgress
            // 
            this.downloadProgress.Location = new System.Drawing.Point(12, 175);
            this.downloadProgress.Name = "downloadProgress";
            this.downloadProgress.Size = new System.Drawing.Size(351, 14);
            this.downloadProgress.TabIndex = 3;
            // 
            // progressLabel
            // 
            this.progressLabel.AutoSize = true;
            this.progressLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.progressLabel.Location = new System.Drawing.Point(12, 156);
            this.progressLabel.Name = "progressLabel";
            this.progressLabel.Size = new System.Drawing.Size(98, 13);
            this.progressLabel.TabIndex = 8;
            this.progressLabel.Text = "Awaiting Download";
            // 
            // statusMessage
            // 
            this.statusMessage.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.statusMessage.Location = new System.Drawing.Point(12, 10);
            this.statusMessage.Multiline = true;
            this.statusMessage.Name = "statusMessage";
            this.statusMessage.ReadOnly = true;
            this.statusMessage.Size = new System.Drawing.Size(351, 70);
            this.statusMessage.TabIndex = 9;
            this.statusMessage.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // setDownloadFolder
            // 
            this.setDownloadFolder.Location = new System.Drawing.Point(340, 91);
            this.setDownloadFolder.Name = "setDownloadFolder";
            this.setDownloadFolder.Size = new System.Drawing.Size(23, 23);
            this.setDownloadFolder.TabIndex = 10;
            this.setDownloadFolder.Text = "...";
            this.setDownloadFolder.UseVisualStyleBackColor = true;
            this.setDownloadFolder.Click += new System.EventHandler(this.setDownloadFolder_Click);
            // 
            // downloadFolder
            // 
            this.downloadFolder.BackColor = System.Drawing.SystemColors.Info;
            this.downloadFolder.Location = new System.Drawing.Point(15, 92);
            this.downloadFolder.Name = "downloadFolder";
            this.downloadFolder.ReadOnly = true;
            this.downloadFolder.Size = new System.Drawing.Size(319, 20);
            this.downloadFolder.TabIndex = 11;
            this.downloadFolder.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // Form1
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(377, 204);
            this.Controls.Add(this.downloadFolder);
            this.Controls.Add(this.setDownloadFolder);
            this.Controls.Add(this.statusMessage);
            this.Controls.Add(this.progressLabel);
            this.Controls.Add(this.downloadProgress);
            this.Controls.Add(this.downloadButton);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.MaximizeBox = false;
            this.Name = "Form1";
            this.Text = "SYRITIA Update Downloader";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
