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
// http_proxy), presses its download button through X (xdotool) and checks the copied tools,
// or, with no site, the error shown.
// Run under xvfb-run with the winpath preload, as run.sh does.
public class DownloadTests
{
    [Fact]
    public void DownloadInstallsTheTools()
    {
        var folder = EmptyInstallerFolder();
        var port = FreePort();
        var server = Process.Start(new ProcessStartInfo("python3", $"\"{Site}/server.py\" {port}") { UseShellExecute = false, RedirectStandardOutput = true });
        var installer = (Process)null;
        try
        {
            Assert.Equal("ready", server.StandardOutput.ReadLine());
            installer = StartInstaller(folder, port);
            PressDownload(installer);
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

    // With the download site out of reach, the installer says so and stays open.
    [Fact]
    public void FailedDownloadIsReported()
    {
        var folder = EmptyInstallerFolder();
        var installer = StartInstaller(folder, FreePort());
        try
        {
            PressDownload(installer);
            Assert.True(Window("Erreur de t.*chargement", installer) != "", "no download error shown"); // xdotool matches bytes: no accents
            Assert.False(installer.HasExited);
        }
        finally
        {
            if (!installer.HasExited) installer.Kill();
        }
    }

    static readonly string Site = Path.GetFullPath(Path.Combine(Here(), "..", "..", "stubs", "download-site"));

    static string EmptyInstallerFolder()
    {
        var folder = Path.GetFullPath(Path.Combine(Here(), "..", "..", "run", "installer"));
        foreach (var d in new[] { "Drivers", "FFMPEG", "zip", "exiv2", "r128", "HandBrake", "cdda2wav", "cdburner", "youtubedl", "mediainfo", "dvdauthor" })
            if (Directory.Exists(Path.Combine(folder, d))) Directory.Delete(Path.Combine(folder, d), true);
        return folder;
    }

    static int FreePort()
    {
        var listener = new TcpListener(IPAddress.Loopback, 0);
        listener.Start();
        var port = ((IPEndPoint)listener.LocalEndpoint).Port;
        listener.Stop();
        return port;
    }

    // The installer, with the processor name in its registry, reaching the site through the proxy on this port.
    static Process StartInstaller(string folder, int port)
    {
        var registry = Path.Combine(Path.GetTempPath(), "DownloadTests-registry");
        Process.Start("sh", $"\"{Site}/cpu-registry.sh\" \"{registry}\"").WaitForExit();
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", registry);
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" + port);
        return Process.Start(new ProcessStartInfo("mono", "download.exe") { UseShellExecute = false, WorkingDirectory = folder });
    }

    static void PressDownload(Process installer)
    {
        var window = Window("Shutter Encoder", installer);
        Assert.True(window != "", "the installer shows no window");
        Thread.Sleep(1000);
        Xdotool($"mousemove --window {window} 150 70 click 1"); // the download button
    }

    static string Window(string title, Process owner)
    {
        var window = "";
        for (var clock = Stopwatch.StartNew(); window == "" && !owner.HasExited && clock.Elapsed.TotalSeconds < 60; Thread.Sleep(500))
            window = Xdotool($"search --onlyvisible --name \"{title}$\"").Split('\n')[0];
        return window;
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
