using System;
using pTasks;

    public static class Program
{
    [MTAThread] private static void Main()
    {
        try
        {
            Settings.LoadSettings();

			UiTranslator.LoadTranslations();

			State.Initialise();
			State.GuiText = new GuiTextStrings();

            SettingsMigrator.Migrate();

            UpdateChecker.CheckForUpdates(false);

            UpdateChecker.StartBackgroundUpdateCheck();

			State.frmMain = new TaskListForm3();
			// Mono's message loop catches a window's exceptions itself; rethrown here, they end
			// Application.Run and reach the catch below with their own stack trace.
			System.Windows.Forms.Application.ThreadException += (sender, e) => System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(e.Exception).Throw();
			System.Windows.Forms.Application.Run(State.frmMain);
		}
		catch (Exception ex) { CrashReporter.Report(ex); }
    }
}
