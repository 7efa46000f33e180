/*
 * Downloads three archives into a Drivers folder under the startup path, unpacks them and copies
 * the tool files it recognises into fixed folders relative to the working directory. A click on
 * Download starts BackgroundDowload, whose DoWork runs on a worker thread and blocks while
 * WebClient downloads each file in turn. Its RunWorkerCompleted handler either reports the error
 * or unpacks 7za.exe and starts BackgroundInstall. That worker extracts the remaining archives,
 * walks the tree with GetDirectories and then closes the form. On close, FormClosed warns when any
 * expected tool file is absent.
 */
namespace download
{
	using Microsoft.VisualBasic.CompilerServices;
	using Microsoft.VisualBasic.FileIO;

	using Microsoft.Win32;
	using System;
	using System.Collections;
	using System.ComponentModel;
	using System.Diagnostics;
	using System.Drawing;
	using System.IO;
	using System.Net;
	using System.Threading;
	using System.Windows.Forms;

	public partial class demarrage : Form
	{

		#region "Form routines"

		/// <summary>
		/// Set by DoWork before each completed() and downloadfile() call; both read them, so each
		/// URL and file name pair must be assigned first.
		/// </summary>
		private string url;
		private string urlfile;

		/// <summary>
		/// Set to true by client_DownloadCompleted and polled by the worker thread to know when the
		/// asynchronous download has ended.
		/// </summary>
		private bool complete;
		/// <summary>
		/// Result of the last completed() call: true when the local file exists and its size agrees
		/// with the server's.
		/// </summary>
		private bool completedfile;

		/// <summary>
		/// One client is reused for every download, so the downloads must run one after another.
		/// </summary>
		WebClient Client;

		/// <summary>
		/// Error from the last download, passed from the WebClient callback to the worker, which
		/// rethrows it.
		/// </summary>
		private Exception downloadError;

        private void demarrage_Load(System.Object sender, System.EventArgs e)
        {

            this.Icon = download.My.Resources.Resources.icon;

            // An existing Drivers folder marks an earlier attempt; completed() later skips any
            // file whose size already matches the server, so the button is relabelled as a resume.
            if (!Directory.Exists(Application.StartupPath + "\\Drivers"))
            {
                Directory.CreateDirectory(Application.StartupPath + "\\Drivers");
            }
            else
            {
                Download.Text = "Reprendre le téléchargement des drivers";
            }

        }

		private void demarrage_FormClosed(object sender, FormClosedEventArgs e)
		{
			 // Requests cancellation of the download worker before the file check runs.
			 BackgroundDowload.CancelAsync();
			// Paths are relative to the working directory, matching the destinations
			// GetDirectories copies into, so a tool added there needs its file added here. The
			// non-short-circuit & tests every file; any single missing file shows the warning.
			if (File.Exists("zip\\zip.exe") & File.Exists("exiv2\\libexpat.dll") & File.Exists("exiv2\\exiv2.exe") & File.Exists("zip\\7za.exe") & File.Exists("FFMPEG\\ffmpeg.exe") & File.Exists("FFMPEG\\ffprobe.exe") & File.Exists("FFMPEG\\ffplay.exe") & File.Exists("HandBrake\\HandBrakeCLI.exe") & File.Exists("cdda2wav\\cdda2wav.exe") & File.Exists("cdda2wav\\cygwin1.dll") & File.Exists("cdburner\\cdbxpcmd.exe") & File.Exists("cdburner\\cdbxpcmd.exe.manifest") & File.Exists("cdburner\\CsLib.dll") & File.Exists("cdburner\\Interop.RocketDivision.StarBurnX.dll") & File.Exists("cdburner\\Native.CsLib.manifest") & File.Exists("cdburner\\StarBurn.dll") & File.Exists("cdburner\\StarBurnX15.dll") & File.Exists("youtubedl\\youtube-dl.exe") & File.Exists("r128\\r128gain.exe") & File.Exists("r128\\r128gain-tools\\libsox-2.dll") & File.Exists("r128\\r128gain-tools\\sox.exe") & File.Exists("mediainfo\\MediaInfo.exe") & File.Exists("mediainfo\\MediaInfo.dll") & File.Exists("dvdauthor\\dvdauthor.exe") & File.Exists("dvdauthor\\cyggcc_s-1.dll") & File.Exists("dvdauthor\\cygz.dll") & File.Exists("dvdauthor\\cygwin1.dll") & File.Exists("dvdauthor\\cygiconv-2.dll") & File.Exists("dvdauthor\\cygxml2-2.dll") & File.Exists("dvdauthor\\dvd.xml"))
			{
			}
			else
			{
				MessageBox.Show("Toutes les fonctions ne sont pas disponibles !", "Vous n'avez pas fini d'installer tous les logiciels requis", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}

        /// <summary>
        /// Recursive: DirectoryList gathers every subdirectory path under StartPath, and each
        /// recognised file name is copied, with overwrite, into its tool folder. A name listed both
        /// here and in the rule at 415 is copied to both folders.
        /// </summary>
        public void GetDirectories(string StartPath, ref ArrayList DirectoryList)
        {
            // Get a list of all directories in the StartPath folder
            string[] SubDirs = Directory.GetDirectories(StartPath);
            DirectoryList.AddRange(SubDirs);
            // Get a list of all files in the StartPath folder
            string[] files = Directory.GetFiles(StartPath);
 
            foreach (string singlefile in files)
            {
                var endpath = Path.GetFileName(singlefile);
                var size = new FileInfo(singlefile);

                if (endpath == "libexpat.dll" | endpath == "exiv2.exe")
                {
                    My.MyProject.Computer.FileSystem.CopyFile(singlefile, "exiv2\\" + endpath, true);
                }
                if (endpath == "zip.exe")
                {
                    My.MyProject.Computer.FileSystem.CopyFile(singlefile, "zip\\" + endpath, true);
                }
                if (endpath == "7za.exe")
                {
                    My.MyProject.Computer.FileSystem.CopyFile(singlefile, "zip\\" + endpath, true);
                }
                // & binds tighter than |, so only the last name in the list needs a size above 10
                // MB. For example, a 5 000 000-byte file gives 5.0 and is not copied, while the
                // first two names are copied at any size.
                if (endpath == "ffprobe.exe" | endpath == "ffplay.exe" | endpath == "ffmpeg.exe" & size.Length / 1000000.0 > 10)
                {
                    My.MyProject.Computer.FileSystem.CopyFile(singlefile, "FFMPEG\\" + endpath, true);
                }
                if (endpath == "HandBrakeCLI.exe")
                {
                    My.MyProject.Computer.FileSystem.CopyFile(singlefile, "HandBrake\\" + endpath, true);
                }
                if (endpath == "cdda2wav.exe" | endpath == "cygwin1.dll")
                {
                    My.MyProject.Computer.FileSystem.CopyFile(singlefile, "cdda2wav\\" + endpath, true);
                }
                if (endpath == "cdbxpcmd.exe" | endpath == "cdbxpcmd.exe.manifest" | endpath == "CsLib.dll" | endpath == "Interop.RocketDivision.StarBurnX.dll" | endpath == "Native.CsLib.manifest" | endpath == "StarBurn.dll" | endpath == "StarBurnX15.dll")
                {
                    My.MyProject.Computer.FileSystem.CopyFile(singlefile, "cdburner\\" + endpath, true);
                }
                if (endpath == "youtube-dl.exe")
                {
                    My.MyProject.Computer.FileSystem.CopyFile(singlefile, "youtubedl\\" + endpath, true);
                }
                if (endpath == "r128gain.exe")
                {
                    My.MyProject.Computer.FileSystem.CopyFile(singlefile, "r128\\" + endpath, true);
                }
                if (endpath == "MediaInfo.exe" | endpath == "MediaInfo.dll")
                {
                    My.MyProject.Computer.FileSystem.CopyFile(singlefile, "mediainfo\\" + endpath, true);
                }
                if (endpath == "dvdauthor.exe" | endpath == "cyggcc_s-1.dll" | endpath == "cygz.dll" | endpath == "cygwin1.dll" | endpath == "cygiconv-2.dll" | endpath == "cygxml2-2.dll" | endpath == "dvd.xml")
                {
                    My.MyProject.Computer.FileSystem.CopyFile(singlefile, "dvdauthor\\" + endpath, true);
                }

            }

            // Recursing first handles deeper levels; the loops below also act on each direct
            // subdirectory. The folder named in the condition is copied whole, and its files are
            // copied again by the recursion.
            foreach (string SubDir in SubDirs)
            {
                GetDirectories(SubDir, ref DirectoryList);
                if (SubDir.Contains("r128gain-tools"))
                {
                    My.MyProject.Computer.FileSystem.CopyDirectory(SubDir, "r128\\r128gain-tools", true);
                }

                string[] files2 = Directory.GetFiles(SubDir);
                foreach (string filename in files2)
                {
                    string start = Path.GetFileName(filename);
                    if (start == "youtube-dl.exe")
                    {
                        My.MyProject.Computer.FileSystem.CopyFile(filename, "youtubedl\\" + start, true);
                    }
                }
            }
        }

        private void Download_Click(System.Object sender, System.EventArgs e)
        {
            // Disabled so a second click can't call RunWorkerAsync while the worker is busy; it is
            // re-enabled on error or after installation.
            Download.Enabled = false;
            BackgroundDowload.RunWorkerAsync();
        }

        private void BackgroundDowload_DoWork(object sender, System.ComponentModel.DoWorkEventArgs e)
        {
            // Lets this thread and the WebClient callbacks set totalprogress and other controls
            // directly without the cross-thread InvalidOperationException.
            System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = false;

            // 7zip
            url = "http://downloads.sourceforge.net/project/sevenzip/7-Zip/9.20/7za920.zip?r=http%3A%2F%2Fwww.7-zip.org%2Fdownload.html&ts=1392223912&use_mirror=freefr";
            urlfile = "7za.zip";
            // Sets completedfile; a file already present with the server's size is not downloaded
            // again.
            completed();
            if (completedfile == false)
            {
                downloadfile();
                // Polls every 100 ms until client_DownloadCompleted sets complete, so the files
                // download strictly in sequence.
                do
                {
                    Thread.Sleep(100);
                } while (! complete);
                // Rethrowing makes the failure reach RunWorkerCompleted as e.Error and stops the
                // later downloads.
                if (downloadError != null) throw downloadError;
            }

            // unzip
            url = "http://stahlworks.com/dev/unzip.exe";
            urlfile = "unzip.exe";

            completed();
            if (completedfile == false)
            {
                downloadfile();
                do
                {
                    Thread.Sleep(100);
                } while (!complete);
                if (downloadError != null) throw downloadError;
                // Checks the new file against the server size again, deleting it on a mismatch or
                // filling the progress bar on a match.
                completed();
            }

            // Drivers
            string arch = Registry.LocalMachine.OpenSubKey("Hardware\\Description\\System\\CentralProcessor\\0").GetValue("Identifier").ToString();
            // An identifier containing "x86" picks the first URL and any other picks the second;
            // both are saved as Drivers.7z, so later steps don't depend on which one was used.
            if (arch.Contains("x86"))
            {
                url = "http://www.drivers-host.example/Drivers32.7z";
            }
            else
            {
                url = "http://www.drivers-host.example/Drivers.7z";
            }
            urlfile = "Drivers.7z";
        completed();
            if (completedfile == false)
            {
                downloadfile();
                do
                {
                    Thread.Sleep(100);
                } while (!complete);
                if (downloadError != null) throw downloadError;
                completed();
            }
        }

        /// <summary>
        /// Runs on the UI thread, because RunWorkerAsync was called from Download_Click.
        /// </summary>
        private void BackgroundDowload_RunWorkerCompleted(object sender, System.ComponentModel.RunWorkerCompletedEventArgs e)
        {
            if (e.Error != null)
            {
                MessageBox.Show(e.Error.Message, "Erreur de téléchargement", MessageBoxButtons.OK, MessageBoxIcon.Error);
                Download.Enabled = true;
                return;
            }
            // Hides the window buttons while unpacking, and Marquee shows activity without a
            // measured value; BackgroundInstall restores ControlBox.
            ControlBox = false;
            etat.Text = "Décompression en cours :";
            totalprogress.Style = ProgressBarStyle.Marquee;

            // 7za.exe comes out of 7za.zip, which unzip.exe unpacks into Drivers; the UI thread
            // waits for it because BackgroundInstall needs 7za.exe.
            if (!FileSystem.FileExists(Application.StartupPath + "\\Drivers\\7za.exe"))
            {
                Process proc = new Process();
                proc.StartInfo.FileName = "Drivers\\unzip.exe";
                proc.StartInfo.CreateNoWindow = true;
                proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
                proc.StartInfo.Arguments = "-o -x \"" + Application.StartupPath + "\\Drivers\\7za.zip\" -d \"" + Application.StartupPath + "\\Drivers\"";
                proc.Start();
                proc.WaitForExit();
            }

            BackgroundInstall.RunWorkerAsync();
        }

        /// <summary>
        /// Resets the shared flags before starting; DownloadFileAsync returns at once and
        /// completion is signalled through client_DownloadCompleted.
        /// </summary>
        private void downloadfile()
        {
            complete = false;
            downloadError = null;
            Client.DownloadProgressChanged += new DownloadProgressChangedEventHandler(client_ProgressChanged);
            Client.DownloadFileCompleted += new System.ComponentModel.AsyncCompletedEventHandler(client_DownloadCompleted);
            Client.DownloadFileAsync(new Uri(url), Application.StartupPath + "\\Drivers\\" + urlfile);
        }

        void client_ProgressChanged(object sender, DownloadProgressChangedEventArgs e)
        {
            // The server may not send a total size, so no maximum can be set.
            if (e.TotalBytesToReceive <= 0) return;
            // checked makes a size above int.MaxValue throw OverflowException rather than wrap to
            // a negative maximum.
            totalprogress.Maximum = checked((int)e.TotalBytesToReceive);
            totalprogress.Value = checked((int)e.BytesReceived);
        }

        void client_DownloadCompleted(object sender, System.ComponentModel.AsyncCompletedEventArgs e)
        {
            downloadError = e.Error;
            complete = true;
        }

        /// <summary>
        /// Compares the local file length with the server's Content-Length, opening a read stream
        /// only to get the response headers. For example, a local size of 500 against 800 on the
        /// server deletes the file and leaves completedfile false. A missing header converts to 0,
        /// which counts as complete.
        /// </summary>
        private void completed()
        {
            if (FileSystem.FileExists("Drivers\\" + urlfile))
            {
                long ServerSideFileSize;
                FileInfo NewFile = new FileInfo("Drivers\\" + urlfile);
                long ClientSideFileSize = NewFile.Length;
                WebClient fullFile = new WebClient();
                Stream WebFile = fullFile.OpenRead(url);
                ServerSideFileSize = Convert.ToInt64(fullFile.ResponseHeaders["Content-Length"]);
                WebFile.Close();
                fullFile.Dispose();

                // A zero server size can't be compared, so the existing file is kept.
                if (ServerSideFileSize > 0 && ClientSideFileSize != ServerSideFileSize)
                {
                    My.MyProject.Computer.FileSystem.DeleteFile("Drivers\\" + urlfile);
                    totalprogress.Value = 0;
                    completedfile = false;
                }
                else
                {
                    totalprogress.Value = 100;
                    completedfile = true;
                }
            }
            else
            {
                totalprogress.Value = 0;
                completedfile = false;
            }
        }


        /// <summary>
        /// Drag state for moving the borderless form; mousex and mousey hold the cursor's offset
        /// from the form's top-left corner.
        /// </summary>
        private bool drag;
        private int mousex;
        private int mousey;

        /// <summary>
        /// Reuses one Process, setting new arguments before each Start, and waits for each
        /// extraction, so the archives unpack one at a time before the copy step.
        /// </summary>
        private void BackgroundInstall_DoWork(System.Object sender, System.ComponentModel.DoWorkEventArgs e)
        {
            Control.CheckForIllegalCrossThreadCalls = false;
            Process proc = new Process();
            proc.StartInfo.FileName = "Drivers\\7za.exe";
            proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
            proc.StartInfo.CreateNoWindow = true;
            DirectoryInfo Dir = new DirectoryInfo(Application.StartupPath + "\\Drivers");
            FileInfo[] ft = Dir.GetFiles();
            foreach (FileInfo f in ft)
            {
                // | binds tighter than &&, so the name test applies to all three extensions and
                // 7za.zip is never extracted here.
                if (Path.GetExtension(f.Name) == ".zip" | Path.GetExtension(f.Name) == ".7z" | Path.GetExtension(f.Name) == ".rar" && f.Name != "7za.zip")
                {
                    // 7za's "x" extracts with paths, -o sets the output folder and -y answers yes
                    // to prompts. For example, Drivers.7z unpacks into Drivers\Drivers.
                    proc.StartInfo.Arguments = "x \"" + f.FullName + "\" -o\"" + Application.StartupPath + "\\Drivers\\" + Path.GetFileNameWithoutExtension(f.Name) + "\" -y";
                    proc.Start();
                    proc.WaitForExit();
                }
            }
            // Invoke runs the update on the UI thread and waits for it.
            Invoke((MethodInvoker)delegate { etat.Text = "Installations des drivers..."; });
            ArrayList al = new ArrayList();
            GetDirectories(Application.StartupPath + "\\Drivers", ref al);

            // Closing the form raises FormClosed, which then checks the copied files.
            Invoke((MethodInvoker)delegate
            {
                Download.Enabled = true;
                ControlBox = true;
                Close();
            });
        }


        private void Quit_Click(System.Object sender, System.EventArgs e)
        {
            Close();
        }

        private void Quit_MouseHover(System.Object sender, System.EventArgs e)
        {
            Quit.BackgroundImage = download.My.Resources.Resources.quit2;
        }

        private void Quit_MouseLeave(System.Object sender, System.EventArgs e)
        {
            Quit.BackgroundImage = download.My.Resources.Resources.quit;
        }
        private void Panel1_MouseDown(System.Object sender, System.Windows.Forms.MouseEventArgs e)
        {
            drag = true;
            // Example: Left 100 and cursor X 130 give mousex 30; moving the cursor to 200 sets
            // Left to 170, so the grab point stays under the cursor.
            mousex = Cursor.Position.X - this.Left;
            mousey = Cursor.Position.Y - this.Top;
        }

        private void Panel1_MouseMove(System.Object sender, System.Windows.Forms.MouseEventArgs e)
        {
            // Moves only between MouseDown and MouseUp on Panel1, which acts as the title bar of a
            // form with no border.
            if (drag == true)
            {
                this.Top = Cursor.Position.Y - mousey;
                this.Left = Cursor.Position.X - mousex;
            }
        }

        private void Panel1_MouseUp(System.Object sender, System.Windows.Forms.MouseEventArgs e)
        {
            drag = false;
        }
    }
        #endregion
}
