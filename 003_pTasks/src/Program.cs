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
			System.Windows.Forms.Application.Run(State.frmMain);
		}
		catch (Exception ex) { CrashReporter.Report(ex); }
    }
}
