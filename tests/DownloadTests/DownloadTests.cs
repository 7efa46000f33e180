using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Runtime.CompilerServices;
using System.Threading;
using Xunit;

// Starts the tools installer as `./run.sh installer` does (download.exe alone in run/installer,
// laid out by run.sh) against the download site stand-in (stubs/download-site, reached through
// http_proxy), presses its download button through X (xdotool) and checks the copied tools.
// Run under xvfb-run with the winpath preload, as run.sh does.
public class DownloadTests
{
    [Fact]
    public void DownloadInstallsTheTools()
    {
        var site = Path.GetFullPath(Path.Combine(Here(), "..", "..", "stubs", "download-site"));
        var folder = Path.GetFullPath(Path.Combine(Here(), "..", "..", "run", "installer"));
        foreach (var d in new[] { "Drivers", "FFMPEG", "zip", "exiv2", "r128", "HandBrake", "cdda2wav", "cdburner", "youtubedl", "mediainfo", "dvdauthor" })
            if (Directory.Exists(Path.Combine(folder, d))) Directory.Delete(Path.Combine(folder, d), true);
        var registry = Path.Combine(Path.GetTempPath(), "DownloadTests-registry");
        Process.Start("sh", $"\"{site}/cpu-registry.sh\" \"{registry}\"").WaitForExit();
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", registry);
        var listener = new TcpListener(IPAddress.Loopback, 0);
        listener.Start();
        var port = ((IPEndPoint)listener.LocalEndpoint).Port;
        listener.Stop();
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" + port);
        var server = Process.Start(new ProcessStartInfo("python3", $"\"{site}/server.py\" {port}") { UseShellExecute = false, RedirectStandardOutput = true });
        var installer = (Process)null;
        try
        {
            Assert.Equal("ready", server.StandardOutput.ReadLine());
            installer = Process.Start(new ProcessStartInfo("mono", "download.exe") { UseShellExecute = false, WorkingDirectory = folder });
            var window = "";
            for (var clock = Stopwatch.StartNew(); window == "" && !installer.HasExited && clock.Elapsed.TotalSeconds < 60; Thread.Sleep(500))
                window = Xdotool("search --onlyvisible --name \"Shutter Encoder$\"").Split('\n')[0];
            Assert.True(window != "", "the installer shows no window");
            Thread.Sleep(1000);
            Xdotool($"mousemove --window {window} 150 70 click 1"); // the download button
            Assert.True(installer.WaitForExit(60000), "the installer did not close (or shows its missing-tools warning)");
        }
        finally
        {
            server.Kill();
            if (installer != null && !installer.HasExited) installer.Kill();
        }
        foreach (var f in new[] { "FFMPEG/ffmpeg.exe", "FFMPEG/ffprobe.exe", "zip/zip.exe", "zip/7za.exe", "exiv2/exiv2.exe", "r128/r128gain-tools/sox.exe", "dvdauthor/dvd.xml", "youtubedl/youtube-dl.exe" })
            Assert.True(File.Exists(Path.Combine(folder, f)), f);
        Assert.True(new FileInfo(Path.Combine(folder, "FFMPEG/ffmpeg.exe")).Length > 10000000);
    }

    static string Xdotool(string arguments)
    {
        var run = Process.Start(new ProcessStartInfo("xdotool", arguments) { UseShellExecute = false, RedirectStandardOutput = true });
        var output = run.StandardOutput.ReadToEnd().Trim();
        run.WaitForExit();
        return output;
    }

    static string Here([CallerFilePath] string path = "") => Path.GetDirectoryName(path);
}
