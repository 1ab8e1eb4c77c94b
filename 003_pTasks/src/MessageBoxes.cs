/*
 * Thin static wrappers over ManilaMessageBoxHelper.MessageBoxShow with two-button and one-button
 * overloads. Each returns the helper's Result, so callers can tell which button was pressed.
 */
using ValtaTia.ManilaDotNetSDK;
using System.Windows.Forms;

	public static class MessageBoxes
	{
		public static ManilaMessageBoxHelper.Result ShowMessageBox(string title, string text, string button1, string button2)
		{
			return ManilaMessageBoxHelper.MessageBoxShow(title, text, button1, button2);
		}


		public static ManilaMessageBoxHelper.Result ShowMessageBox(string title, string text, string button1)
		{
			return ManilaMessageBoxHelper.MessageBoxShow(title, text, button1);
		}

	}
