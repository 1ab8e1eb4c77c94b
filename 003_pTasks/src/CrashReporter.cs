/*
 * Records an exception and the current process, then shows a modal error report on a new thread
 * and kills the process once the dialog closes.
 */
using System;
using System.Diagnostics;
using System.Threading;

public static class CrashReporter
{
    public static ErrorReportForm crashDialog;
    public static Exception lastException;
    public static Process currentProcess;

    public static void Report(Exception ex)
    {
        // These static fields carry the data to ShowCrashDialog, so they are set before the thread
        // starts.
        lastException = ex;
        currentProcess = Process.GetCurrentProcess();

        System.Threading.Thread thread = new System.Threading.Thread(new ThreadStart(ShowCrashDialog));
        thread.Start();
    }

    public static void ShowCrashDialog()
    {
        crashDialog = new ErrorReportForm(lastException);
        crashDialog.ShowDialog();

        currentProcess.Kill();
    }
}
