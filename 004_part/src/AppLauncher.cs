/*
 * Asks the user through a Manila message box what to do. The first button replaces State.Settings
 * with a new Settings object and saves it. The second button only shows a message, and any other
 * result ends without one.
 */
using System;
using ValtaTia.ManilaDotNetSDK;
using pTasks;

internal static class AppLauncher
{
	[MTAThread]
	private static void Main()
	{
		ManilaMessageBoxHelper.Result choice = ManilaMessageBoxHelper.MessageBoxShow(StringDecoder.GetString(-714467204), StringDecoder.GetString(-714467325), StringDecoder.GetString(-714467089), StringDecoder.GetString(-714467099));
		if (choice == ManilaMessageBoxHelper.Result.Button1)
		{
			State.Settings = new Settings();
			Settings.SaveSettings();
			ManilaMessageBoxHelper.MessageBoxShow(StringDecoder.GetString(-714467204), StringDecoder.GetString(-714467086), StringDecoder.GetString(-714467173));
			return;
		}
		if (choice != ManilaMessageBoxHelper.Result.Button2)
		{
			return;
		}
		ManilaMessageBoxHelper.MessageBoxShow(StringDecoder.GetString(-714467204), StringDecoder.GetString(-714467179), StringDecoder.GetString(-714467173));
	}
}
