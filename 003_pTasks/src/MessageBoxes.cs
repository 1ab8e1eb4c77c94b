using ValtaTia.ManilaDotNetSDK;
using System.Windows.Forms;

	public static class MessageBoxes
	{
		public static ManilaMessageBoxHelper.Result ShowMessageBox(string text, string caption, string button1, string button2)
		{
			return ManilaMessageBoxHelper.MessageBoxShow(text, caption, button1, button2);
		}


		public static ManilaMessageBoxHelper.Result ShowMessageBox(string text, string caption, string button1)
		{
			return ManilaMessageBoxHelper.MessageBoxShow(text, caption, button1);
		}

	}
