using System;
using System.Windows.Forms;

	public static class SettingsMenuHelper
	{
		/// <summary>
		/// Create menu item based on administration object and assigns event handler.
		/// </summary>
		/// <param name="setting"></param>
		/// <param name="handler"></param>
		public static MenuItem CreateMenuItem(SettingNode setting, EventHandler handler)
		{
			MenuItem item = new MenuItem();
			item.Text = UiTranslator.TranslateText(setting.Title);
			item.Checked = (bool)PropertyBindingHelper.GetMemberValue(setting);
			item.Click += handler;
			return item;
		}

		/// <summary>
		/// Refresh property of all sibling objects in branch.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="branch"></param>
		public static void ApplyMenuSelection(object sender, string branch)
		{
			string text = ((MenuItem)sender).Text;
			foreach (SettingNode setting in pTasks.State.SettingsTree.entriesByCategory[branch])
			{
				if (UiTranslator.TranslateText(setting.Title) == text) { PropertyBindingHelper.SetMemberValue(setting, true); }
				else { PropertyBindingHelper.SetMemberValue(setting, false); }
			}
			pTasks.Settings.SaveSettings();
			pTasks.State.frmMain.RefreshTasks();
		}
	}
