/*
 * Runs AppRunner.exe under mono as a child process and checks its exit code and what it starts.
 * MakeScript writes a shell script into a fresh temp folder that creates a marker file when run,
 * so a test can tell whether AppRunner started it. One test passes a live sleep process's id,
 * "install" and the script, and expects AppRunner to return after that process exited and the
 * marker to appear; the other passes two arguments and expects no marker.
 */
using System.Diagnostics;
using System.IO;
using Xunit;

public class AppRunnerTests
{
    private static readonly string AppRunner = Path.Combine(Path.GetDirectoryName(typeof(AppRunnerTests).Assembly.Location), "AppRunner.exe");

    private static int Run(params string[] args)
    {
        // The arguments are joined with spaces, so callers quote any path that may contain spaces.
        using (var process = Process.Start(new ProcessStartInfo("mono", "\"" + AppRunner + "\" " + string.Join(" ", args)) { UseShellExecute = false }))
        {
            // A run longer than 60 seconds fails the test instead of hanging it.
            Assert.True(process.WaitForExit(60000));
            return process.ExitCode;
        }
    }

    private static (string script, string mark) MakeScript()
    {
        var dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
        Directory.CreateDirectory(dir);
        var script = Path.Combine(dir, "installer.sh");
        var mark = Path.Combine(dir, "installed");
        File.WriteAllText(script, "#!/bin/sh\ntouch '" + mark + "'\n");
        Process.Start("chmod", "+x '" + script + "'").WaitForExit();
        return (script, mark);
    }

    [Fact]
    public void InstallWaitsForTheProcessToExitThenStartsTheFile()
    {
        var (script, mark) = MakeScript();
        using (var running = Process.Start(new ProcessStartInfo("sleep", "2") { UseShellExecute = false }))
        {
            Assert.Equal(0, Run(running.Id.ToString(), "install", "\"" + script + "\""));
            Assert.True(running.HasExited);
        }
        // The marker is polled up to 50 times at 100 ms, about 5 seconds, because the started
        // script may finish after AppRunner exits.
        for (var i = 0; i < 50 && !File.Exists(mark); i++) System.Threading.Thread.Sleep(100);
        Assert.True(File.Exists(mark));
    }

    [Fact]
    public void FewerThanThreeArgumentsStartNothing()
    {
        var (script, mark) = MakeScript();
        Assert.Equal(0, Run("1", "\"" + script + "\""));
        System.Threading.Thread.Sleep(500);
        Assert.False(File.Exists(mark));
    }
}
