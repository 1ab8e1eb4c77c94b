/*
 * Runs crash reporting and restart end to end: one test builds the report form in-process, and the
 * other two launch executables under mono and poll the file system with a time limit, since the
 * child processes give no other signal.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using pTasks;
using Xunit;

public class CrashAndRestartTests
{
    [Fact]
    public void ACrashReportIsWrittenToTheLog()
    {
        Fresh.Start();
        Exception error;
        // The exception is thrown and caught so that it carries a stack trace naming this test
        // method, which the log is expected to contain.
        try
        {
            throw new InvalidOperationException("boom");
        }
        catch (Exception e)
        {
            error = e;
        }

        ErrorReportForm report = new ErrorReportForm(error);

        string log = Private.Get<string>(report, "logPath");
        string text = File.ReadAllText(log);
        File.Delete(log);
        Assert.Contains("boom", text);
        Assert.Contains(nameof(ACrashReportIsWrittenToTheLog), text);
    }

    [Fact]
    public void AFaultInTheMainWindowReachesTheCrashReport()
    {
        // A task row throws when drawn (its field name is hidden); Main's catch must report it.
        Fresh.Start(Fresh.NewTask("Buy milk"));
        // Settings are written to disk so the separate process starts from the same state as this
        // test.
        Settings.SaveSettings();
        string folder = Path.GetDirectoryName(State.PathDirectory);
        // Logs are looked for beside the program folder and are named after it; old matches are
        // deleted so Single below finds only this run's log.
        string logPattern = Path.GetFileName(State.PathDirectory) + StringTable.GetString(843169927) + "*";
        foreach (string old in Directory.GetFiles(folder, logPattern))
            File.Delete(old);

        Process program = Process.Start(new ProcessStartInfo("mono", "'" + Path.Combine(State.PathDirectory, "pTasks.exe") + "'") { UseShellExecute = false });
        Stopwatch clock = Stopwatch.StartNew();
        while (Directory.GetFiles(folder, logPattern).Length == 0 && !program.HasExited && clock.ElapsedMilliseconds < 30000)
            Thread.Sleep(100);
        // The program must still be running when the log appears, because the fault is reported
        // without the process exiting.
        bool running = !program.HasExited;
        if (running)
            program.Kill();

        Assert.True(running);
        string log = Directory.GetFiles(folder, logPattern).Single();
        string text = File.ReadAllText(log);
        File.Delete(log);
        Assert.Contains("TaskListItem.DrawCheckBox", text);
    }

    [Fact]
    public void TheHelperStartsPTasksFromItsOwnFolderAfterFourSeconds()
    {
        string folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
        Directory.CreateDirectory(folder);
        File.Copy(Path.Combine(Path.GetDirectoryName(typeof(State).Assembly.Location), "pHelper.exe"), Path.Combine(folder, "pHelper.exe"));
        string started = Path.Combine(folder, "started");
        File.WriteAllText(Path.Combine(folder, "pTasks.exe"), "#!/bin/sh\ntouch '" + started + "'\n");
        Process.Start("chmod", "+x '" + Path.Combine(folder, "pTasks.exe") + "'").WaitForExit();

        // The clock starts before the helper launches, so the elapsed time includes its startup,
        // and the lower bound checks a delay of at least four seconds.
        Stopwatch clock = Stopwatch.StartNew();
        Process helper = Process.Start(new ProcessStartInfo("mono", "'" + Path.Combine(folder, "pHelper.exe") + "'") { UseShellExecute = false });
        helper.WaitForExit(15000);
        while (!File.Exists(started) && clock.ElapsedMilliseconds < 15000)
            Thread.Sleep(100);

        Assert.True(File.Exists(started));
        Assert.InRange(clock.ElapsedMilliseconds, 4000, 15000);
        Directory.Delete(folder, true);
    }
}
