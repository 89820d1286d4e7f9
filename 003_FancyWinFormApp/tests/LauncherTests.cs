using System;
using System.Diagnostics;
using System.IO;
using System.Threading;
using Xunit;

// Starts the launcher as its own process under the test's X display and clicks its buttons
// with xdotool, as a user would.
public class LauncherTests
{
    static readonly string BuildDir = Path.GetDirectoryName(typeof(LauncherTests).Assembly.Location);

    static string Xdotool(string args)
    {
        var p = Process.Start(new ProcessStartInfo("xdotool", args) { UseShellExecute = false, RedirectStandardOutput = true });
        string output = p.StandardOutput.ReadToEnd();
        p.WaitForExit();
        return output.Trim();
    }

    static string WaitForWindow(string title)
    {
        for (int i = 0; i < 100; i++)
        {
            string id = Xdotool($"search --name \"^{title}$\"");
            if (id != "") return id.Split('\n')[0];
            Thread.Sleep(200);
        }
        return "";
    }

    static Process StartLauncher(string dir)
    {
        var p = Process.Start(new ProcessStartInfo("mono", Path.Combine(dir, "ISScad_v25.exe"))
        { UseShellExecute = false, WorkingDirectory = dir, RedirectStandardInput = true, RedirectStandardOutput = true });
        Assert.NotEqual("", WaitForWindow("ISScad v25"));
        Thread.Sleep(500);
        return p;
    }

    // Button centres: the pair sits at y 200..275, x 45..420 and 480..855; "Izlaz" at 262..637, y 395..470.
    static void Click(int x, int y)
    {
        string window = WaitForWindow("ISScad v25");
        Xdotool($"mousemove --window {window} {x} {y} click 1");
    }

    static string LauncherOnlyDir()
    {
        string dir = Path.Combine(Path.GetTempPath(), "launcher_" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(dir);
        File.Copy(Path.Combine(BuildDir, "ISScad_v25.exe"), Path.Combine(dir, "ISScad_v25.exe"));
        return dir;
    }

    [Fact]
    public void Pokreni_s_AutoCADom_starts_the_registered_host_with_WelnoNo_and_the_palette()
    {
        // The host inherits the launcher's standard input and output: the open input keeps it
        // running, and its output tells what it loaded.
        var p = StartLauncher(BuildDir);
        var output = new System.Text.StringBuilder();
        p.OutputDataReceived += (s, e) => { lock (output) output.AppendLine(e.Data); };
        p.BeginOutputReadLine();
        Click(232, 237);
        Assert.True(p.WaitForExit(15000));
        for (int i = 0; i < 100 && !output.ToString().Contains("Command: _.ISSCAD"); i++) Thread.Sleep(200);
        Assert.Contains("Loaded WelnoNo.dll", output.ToString());
        Assert.NotEqual("", WaitForWindow("ISScad v25"));
        p.StandardInput.Close();
    }

    [Fact]
    public void Izlaz_closes_the_launcher()
    {
        var p = StartLauncher(BuildDir);
        Click(450, 432);
        Assert.True(p.WaitForExit(10000));
    }

    [Fact]
    public void Missing_WelnoNo_dll_shows_the_error_and_the_launcher_stays_open()
    {
        var p = StartLauncher(LauncherOnlyDir());
        Click(232, 237);
        Assert.NotEqual("", WaitForWindow("ISScad - Gre.*ka"));
        Thread.Sleep(3500);
        Assert.False(p.HasExited);
        p.Kill();
    }

    [Fact]
    public void Pokreni_samo_ISScad_warns_that_no_running_AutoCAD_is_found()
    {
        var p = StartLauncher(LauncherOnlyDir());
        Click(667, 237);
        Assert.NotEqual("", WaitForWindow("ISScad - Upozorenje"));
        // The warning outlasts the 2 s close timer and its fade: the launcher does not end under it.
        Thread.Sleep(3500);
        Assert.False(p.HasExited);
        p.Kill();
    }
}
