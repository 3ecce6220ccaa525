/*
 * Downloads a file from a URL given on the command line into a chosen folder, shows progress in
 * the form, then closes the form and starts the file when it is an executable. The constructor
 * reads the arguments: args[1] is the URL, args[2] the mode "E" or "Z", and args[3] a suffix for
 * the file name. With fewer arguments the controls are disabled. The folder comes from
 * settings.ini under PATHS/UpdaterPath, and the folder button writes it back and rebuilds
 * localPath. The click handler starts a worker thread running Download, which sends each progress
 * update to the UI thread through Invoke and UpdateProgress.
 */
using System;
using System.Windows.Forms;
using System.Net;
using System.IO;
using System.Threading;
using WelnoVex;
using AMS.Profile;

namespace DownloadManager
{
    public partial class Form1 : Form
    {
        private Thread downloadThread = null;
        private Stream responseStream = null;
        private Stream localStream = null;
        private HttpWebRequest webRequest = null;
        private HttpWebResponse webResponse = null;
        private static int percentProgress;
        private string[] args;
        /// <summary>
        /// Default target, replaced in the constructor only when the mode is "E" or "Z".
        /// </summary>
        private string localPath = "C:\\SyritiaInstaller.exe";
        private Ini settings = new Ini(Application.StartupPath + "\\settings.ini");

        public Form1()
        {
            InitializeComponent();

            args = Environment.GetCommandLineArgs();
            
            // args[0] is the program path, so four entries are needed before args[1] through
            // args[3] can be indexed.
            if(args.Length < 4)
            {
                downloadButton.Enabled = false;
                downloadFolder.Enabled = false;
                setDownloadFolder.Enabled = false;
                statusMessage.Text = "Downloader only runs from SYRITIA - Please Close Now";
                ActiveControl = downloadButton;
            }
            else
            {
                downloadFolder.Text = settings.GetValue("PATHS", "UpdaterPath", Application.StartupPath);

                switch (args[2])
                {
                    case "E" :
                        statusMessage.Text = "Download is an Executable\r\nAfter download is complete this program will close and\r\nthe executable will be run";
                        // For example, folder D:\Updates and args[3] "12" give
                        // D:\Updates\SyritiaUpdate_12.exe.
                        localPath = downloadFolder.Text + "\\SyritiaUpdate_" + args[3] + ".exe";
                        break;
                    case "Z" :
                        downloadFolder.Visible = true;
                        statusMessage.Text = "Download is a Zip Archive.\r\nAfter download completed this program will close. Please open:\r\nSyritiaUpdate_" + args[3] + ".zip\r\nand follow the README file for further information";
                        localPath = downloadFolder.Text + "\\SyritiaUpdate_" + args[3] + ".zip";
                        break;
                }
            }
        }

        void btnDownload_Click(object sender, EventArgs e)
        {
            progressLabel.Text = "Download Starting";

            // Download runs on its own thread so the form stays responsive, and it reaches the
            // controls only through Invoke.
            downloadThread = new Thread(new ThreadStart(Download));

            downloadThread.Start();
        }

        private delegate void UpdateProgessCallback(long BytesRead, long TotalBytes);

        private void UpdateProgress(long BytesRead, long TotalBytes)
        {
            // Integer percent: 1024 of 4096 bytes gives 102400 / 4096 = 25, and an unknown length
            // (-1) or 0 yields 0 instead of dividing.
            percentProgress = TotalBytes > 0 ? Convert.ToInt32((BytesRead * 100) / TotalBytes) : 0;

            downloadProgress.Value = percentProgress;

            progressLabel.Text = "Downloaded " + BytesRead + " out of " + TotalBytes + " (" + percentProgress + "%)";
        }

        private void Download()
        {
            using (WebClient client = new WebClient())
            {
                try
                {
                    webRequest = (HttpWebRequest)WebRequest.Create(args[1]);
                    webRequest.Credentials = CredentialCache.DefaultCredentials;
                    webResponse = (HttpWebResponse)webRequest.GetResponse();

                    // ContentLength is -1 when the server sends no length, which UpdateProgress
                    // turns into 0 percent.
                    Int64 fileSize = webResponse.ContentLength;

                    responseStream = client.OpenRead(args[1]);

                    localStream = new FileStream(localPath, FileMode.Create, FileAccess.Write, FileShare.None);

                    int byteSize = 0;
                    byte[] downBuffer = new byte[2048];

                    // Read returns 0 at the end of the stream, which ends the loop, and each pass
                    // copies at most 2048 bytes.
                    while ((byteSize = responseStream.Read(downBuffer, 0, downBuffer.Length)) > 0)
                    {
                        localStream.Write(downBuffer, 0, byteSize);

                        UpdateProgessCallback updateCallback = new UpdateProgessCallback(UpdateProgress);

                        // Invoke runs UpdateProgress on the UI thread and waits for it, and
                        // localStream.Length is the number of bytes written so far.
                        this.Invoke(updateCallback, new object[] { localStream.Length, fileSize });
                    }

                    responseStream.Close();
                    localStream.Close();

                    // Only an executable download is started, and a zip is left for the user to
                    // open.
                    if(args[2] == "E") System.Diagnostics.Process.Start(localPath);
                    Close();
                }
                catch (Exception a)
                {
                    MessageBox.Show("Problem Encountered " + a.Message);
                    // Either stream can still be null if the failure happened before it was
                    // opened.
                    if (responseStream != null) responseStream.Close();
                    if (localStream != null) localStream.Close();
                    Close();
                }
            }
         }

        private void setDownloadFolder_Click(object sender, EventArgs e)
        {
            FolderBrowserDialog dialog = new FolderBrowserDialog();

            dialog.SelectedPath = downloadFolder.Text;

            if (dialog.ShowDialog() == DialogResult.OK)
            {
                downloadFolder.Text = dialog.SelectedPath;

                // Saving the folder makes the next run start from it.
                settings.SetValue("PATHS", "UpdaterPath", downloadFolder.Text);

                // Rebuilds localPath the same way the constructor does, so a download started
                // after the change goes into the new folder.
                switch (args[2])
                {
                    case "E" :
                        localPath = downloadFolder.Text + "\\SyritiaUpdate_" + args[3] + ".exe";
                        break;
                    case "Z" :
                        localPath = downloadFolder.Text + "\\SyritiaUpdate_" + args[3] + ".zip";
                        break;
                }
            }
        }
    }
}
