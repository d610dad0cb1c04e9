/*
 * Runs calmindst under mono in a scratch folder holding a copy of calmind's Debug build, and
 * checks that fs holds 2 both when the launcher exits and after calmind signals its start by
 * creating apstrt. Dispose then kills every calmind process and waits for them to disappear.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Threading;
using Xunit;

/// <summary>
/// S1: calmindst, run from calmind's program folder (prepared by stubs/host.sh), writes 2 to fs,
/// starts calmind through the calmind.lnk stand-in and ends.
/// </summary>
public class LauncherTests : IDisposable
{
    static readonly string Root = FindRoot(Path.GetDirectoryName(typeof(LauncherTests).Assembly.Location));
    /// <summary>
    /// Eight hex characters of a fresh GUID, so each test instance gets its own folder.
    /// </summary>
    readonly string dir = Path.Combine(Path.GetTempPath(), "programs-under-test", Guid.NewGuid().ToString("N").Substring(0, 8));

    /// <summary>
    /// Walks up parent folders from the start folder until one contains stubs.
    /// </summary>
    static string FindRoot(string d)
    {
        while (!Directory.Exists(Path.Combine(d, "stubs"))) d = Path.GetDirectoryName(d);
        return d;
    }

    static Process Run(string file, string args, string dir)
    {
        // No shell is used, so callers quote paths themselves to keep spaces inside one argument.
        return Process.Start(new ProcessStartInfo(file, args) { UseShellExecute = false, WorkingDirectory = dir });
    }

    public void Dispose()
    {
        foreach (var p in Process.GetProcessesByName("calmind")) p.Kill();
        // A killed copy is counted by name until it is reaped; the next test must not meet it.
        for (int i = 0; i < 120 && Process.GetProcessesByName("calmind").Length > 0; i++) Thread.Sleep(250);
    }

    [Fact]
    public void S1_WritesFs2AndStartsCalmindThroughItsShortcut()
    {
        Directory.CreateDirectory(Path.GetDirectoryName(dir));
        // The target folder does not exist yet, so cp creates it as the copy itself rather than
        // nesting net48 inside it.
        Run("cp", "-r \"" + Path.Combine(Root, "002_calmind", "src", "bin", "Debug", "net48") + "\" \"" + dir + "\"", Root).WaitForExit();
        File.Copy(Path.Combine(Path.GetDirectoryName(typeof(LauncherTests).Assembly.Location), "calmindst.exe"), Path.Combine(dir, "calmindst.exe"));
        Run("bash", "\"" + Path.Combine(Root, "stubs", "host.sh") + "\" calmind \"" + dir + "\"", Root).WaitForExit();

        var launcher = Run("mono", "calmindst.exe", dir);
        Assert.True(launcher.WaitForExit(30000));
        Assert.Equal("2", File.ReadAllText(Path.Combine(dir, "fs")).Trim());
        // Polls for apstrt at most 120 times, 250 ms apart, which is 30 seconds.
        for (int i = 0; i < 120 && !File.Exists(Path.Combine(dir, "apstrt")); i++) Thread.Sleep(250);
        Assert.True(File.Exists(Path.Combine(dir, "apstrt")));
        Assert.Single(Process.GetProcessesByName("calmind"));
        // Reads fs again to check that it still holds 2 after calmind has started.
        Assert.Equal("2", File.ReadAllText(Path.Combine(dir, "fs")).Trim());
    }
}
