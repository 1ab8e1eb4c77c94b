using System;
using ValtaTia.ManilaDotNetSDK;
using Microsoft.WindowsMobile.PocketOutlook;
using System.Reflection;
using System.IO;

namespace pTasks
{
    /// <summary>
    /// pTasks State (global state).
    /// </summary>
    /// <remarks>
    /// Holds various states in order to communicate between the different GUI forms.
    /// </remarks>
    public static class State
    {
        #region Fields-

        /// <summary>
        /// Date Resembling Empty Time (Initial State).
        /// </summary>
        public static DateTime EmptyDate;
        /// <summary>
        /// Initialises Applications Path Directory.
        /// </summary>
        public readonly static String PathDirectory = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
        /// <summary>
        /// Version.
        /// </summary>
        public const Double Version = 0.79902;
        /// <summary>
        /// Version for Force Clear (Upgrade) on Settings.
        /// </summary>
        public const Double VersionForceSettingsClear = 0.714;

        public static OutlookSession Session;
        public static TaskCollection Tasks;
        public static GuiTextStrings GuiText;
        
        /// <summary>
        /// Replaced wholesale on load, on Cancel in the settings form, and read by the settings
        /// tree.
        /// </summary>
        public static Settings Settings;
        /// <summary>
        /// Rebuilt by Settings.PopulateTree each time the settings form opens.
        /// </summary>
        public static AttributeIndex SettingsTree;
        
        public static TaskListForm3 frmMain;

        #endregion

        #region Constructors

        public static void Initialise()
        {
            // EmptyDate takes whatever start date a new, unset Task reports, and is later compared
            // against to tell unset dates.
            Task init = new Task();
            EmptyDate = init.StartDate;
        }
        #endregion

    }
}
