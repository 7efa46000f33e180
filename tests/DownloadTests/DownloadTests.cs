using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Windows.Forms;
using Xunit;

// Runs the tools installer (download.demarrage) against the download site stand-in
// (stubs/download-site, reached through http_proxy) and checks the copied tools.
// Run with LD_PRELOAD=stubs/winpath/winpath.so under xvfb-run, with the runner beside the tests.
public class DownloadTests
{
    [Fact]
    public void DownloadInstallsTheTools()
    {
        var site = Path.GetFullPath(Path.Combine(Here(), "..", "..", "stubs", "download-site"));
        Directory.SetCurrentDirectory(Application.StartupPath); // the installer works in its exe's folder
        foreach (var d in new[] { "Drivers", "FFMPEG", "zip", "exiv2", "r128", "HandBrake", "cdda2wav", "cdburner", "youtubedl", "mediainfo", "dvdauthor" })
            if (Directory.Exists(d)) Directory.Delete(d, true);
        var registry = Path.Combine(Path.GetTempPath(), "DownloadTests-registry");
        Process.Start("sh", $"\"{site}/cpu-registry.sh\" \"{registry}\"").WaitForExit();
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", registry);
        var listener = new TcpListener(IPAddress.Loopback, 0);
        listener.Start();
        var port = ((IPEndPoint)listener.LocalEndpoint).Port;
        listener.Stop();
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" + port);
        var server = Process.Start(new ProcessStartInfo("python3", $"\"{site}/server.py\" {port}") { UseShellExecute = false, RedirectStandardOutput = true });
        try
        {
            Assert.Equal("ready", server.StandardOutput.ReadLine());
            var ui = new Thread(() =>
            {
                var form = new download.demarrage();
                form.Show();
                ((Button)form.Controls.Find("Download", true)[0]).PerformClick();
                while (!form.IsDisposed) { Application.DoEvents(); Thread.Sleep(20); }
            }) { IsBackground = true };
            ui.SetApartmentState(ApartmentState.STA);
            ui.Start();
            Assert.True(ui.Join(TimeSpan.FromMinutes(1)), "the installer did not close (or shows its missing-tools warning)");
        }
        finally { server.Kill(); }
        foreach (var f in new[] { "FFMPEG/ffmpeg.exe", "FFMPEG/ffprobe.exe", "zip/zip.exe", "zip/7za.exe", "exiv2/exiv2.exe", "r128/r128gain-tools/sox.exe", "dvdauthor/dvd.xml", "youtubedl/youtube-dl.exe" })
            Assert.True(File.Exists(f), f);
        Assert.True(new FileInfo("FFMPEG/ffmpeg.exe").Length > 10000000);
    }

    static string Here([CallerFilePath] string path = "") => Path.GetDirectoryName(path);
}
