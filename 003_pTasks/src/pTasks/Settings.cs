/*
 * Holds the application's settings as public fields, loads them from and saves them to an XML file
 * in the application directory, and builds the settings tree from them.
 * AttributeIndex.LoadAttributes finds fields that carry a SettingNode attribute through
 * reflection, so only those fields appear in the tree. LoadSettings must run before PopulateTree,
 * since the tree is built from whatever object is in State.Settings at that moment. DeepClone
 * gives the settings form a copy to restore on Cancel.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Reflection;

namespace pTasks
{
    /// <summary>
    /// Application settings.
    /// </summary>
    /// <remarks>
    /// Fields marked with a SettingNode attribute are shown on the settings form.
    /// </remarks>
    public class Settings
    {
        #region Types--

        /// <summary>
        /// Interface language.
        /// </summary>
        public enum SettingLanguage : int
        {
            /// <summary>
            /// Explicit numbers fix each language's value; casting 2 to SettingLanguage gives
            /// German, and Custom is the highest at 20.
            /// </summary>
            English = 0,
            Greek = 1,
            German = 2,
            Hebrew = 3,
            Dutch = 4,
            Finnish = 5,
            French = 6,
            Italian = 7,
            Norwegian = 8,
            Portuguese = 9,
            Spanish = 10,
            Swedish = 11,
            Danish = 12,
            Russian = 13,
            Turkish = 14,
            Arabic = 15,
            Japanese = 16,
            Hungarian = 17,
            Czech = 18,
            Slovak = 19,
            Custom = 20,
        }

        #endregion

        #region Fields-

        /// <summary>
        /// SaveSettings stamps this with State.Version just before each write.
        /// </summary>
        public double SettingsVersion;
        /// <summary>
        /// Starts false and is set true by LoadSettings only when the file gave back an object.
        /// </summary>
        public bool SettingsWereLoadedFromFile;

        /// <summary>
        /// LoadAttributes keeps only members that carry this attribute and sets each attribute's
        /// DisplayText to the member name, for example InterfaceLanguage here.
        /// </summary>
        [SettingNode("Options", "General", "Language", "(Restart required)", BindingKind.Enumeration)]
        public SettingLanguage InterfaceLanguage;
        [SettingNode("Appearance", "Separators", "Use item separators", "", BindingKind.Boolean)]
        public bool ItemSeparators;
        [SettingNode("Appearance", "Importance Icons", "Show", "(decreased performance)", BindingKind.Boolean)]
        public bool ImportanceIconsShow;
        [SettingNode("Appearance", "Category", "Show", "", BindingKind.Boolean)]
        public bool ShowCategory;
        /// <summary>
        /// Fields tagged with the same last argument form sets: due1, start1, list1, group1, sort1
        /// and sort2. In each set exactly one field defaults to true: ShowDueLine2, ShowStartLine2,
        /// ShowIncomplete, CategoriesOutlook, SortAlphabetically and SortAscending. The others in
        /// each set have no initialiser and start false.
        /// </summary>
        [SettingNode("Appearance", "Due date", "On first line", "", BindingKind.Boolean, "due1")]
        public bool ShowDueLine1;
        [SettingNode("Appearance", "Due date", "Disable", "", BindingKind.Boolean, "due1")]
        public bool ShowDueNone;
        [SettingNode("Appearance", "Start date", "On first line", "", BindingKind.Boolean, "start1")]
        public bool ShowStartLine1;
        [SettingNode("Appearance", "Start date", "Disable", "", BindingKind.Boolean, "start1")]
        public bool ShowStartNone;
        [SettingNode("Options", "Filter", "All", "", BindingKind.Boolean, "list1")]
        public bool ShowAll;
        [SettingNode("Options", "Filter", "Active (Strict)", "(exclude overdue tasks)", BindingKind.Boolean, "list1")]
        public bool ShowIncompleteStrict;
        [SettingNode("Options", "Filter", "Dated tasks", "", BindingKind.Boolean, "list1")]
        public bool ShowDated;
        [SettingNode("Options", "Filter", "Dated tasks (Strict)", "(exclude overdue tasks)", BindingKind.Boolean, "list1")]
        public bool ShowDatedStrict;
        [SettingNode("Options", "Group by", "Importance", "", BindingKind.Boolean, "group1")]
        public bool CategoriesImportance;
        [SettingNode("Options", "Group by", "None", "", BindingKind.Boolean, "group1")]
        public bool CategoriesNone;
        [SettingNode("Options", "Sort Type", "Start Date", "", BindingKind.Boolean, "sort1")]
        public bool SortByStart;
        [SettingNode("Options", "Sort Type", "Due Date", "", BindingKind.Boolean, "sort1")]
        public bool SortByDue;
        [SettingNode("Options", "Sort Type", "Importance", "", BindingKind.Boolean, "sort1")]
        public bool SortByImportanceDesc;
        [SettingNode("Options", "Sort Type", "Category", "", BindingKind.Boolean, "sort1")]
        public bool SortByCategory;
        [SettingNode("Options", "Sort Order", "Descending", "", BindingKind.Boolean, "sort2")]
        public bool SortDescending;

        /// <summary>
        /// These fields and the two Outlook lists have no SettingNode attribute, so the settings
        /// form never shows them.
        /// </summary>
        public bool DisableNotificationsForAweek;
        public bool SuppressNotifications;
        public DateTime LastUpdateNotify = new DateTime(1999, 1, 1);

        /// <summary>
        /// Initialisers give the values a freshly constructed Settings starts with, which is what
        /// LoadSettings falls back to when no file object is returned.
        /// </summary>
        [SettingNode("Options", "General", "Allow update checks", "(may use your data connection)", BindingKind.Boolean)]
        public bool UpdateChecks = true;
        [SettingNode("Options", "General", "Quick task entry", "(on main list)", BindingKind.Boolean)]
        public bool AllowTaskEntry = true;
        [SettingNode("Options", "General", "Quick category field", "", BindingKind.Boolean)]
        public bool QuickCategoryField = true;
        [SettingNode("Options", "General", "Ignore empty categories", "(no active tasks / when assigning)", BindingKind.Boolean)]
        public bool IgnoreCompleteCategories = true;
        [SettingNode("Appearance", "General", "Item Height", "", BindingKind.Integer)]
        public int ListHeight = 55;
        /// <summary>
        /// Colours are stored as ARGB integers from Color.ToArgb; Color.FromArgb turns the number
        /// back into a Color.
        /// </summary>
        [SettingNode("Appearance", "Separators", "Separator color", "", BindingKind.Color)]
        public int ColorSeparator = Color.DarkGray.ToArgb();
        [SettingNode("Appearance", "Colours", "Use colours", "(Rule-based)", BindingKind.Boolean)]
        public bool UseColours = true;
        [SettingNode("Appearance", "Colours", "Urgent items", "", BindingKind.Color)]
        public int ColorUrgent = Color.Moccasin.ToArgb();
        [SettingNode("Appearance", "Colours", "Non-urgent items", "", BindingKind.Color)]
        public int ColorNonUrgent = Color.LightGreen.ToArgb();
        [SettingNode("Appearance", "Colours", "Overdue items", "", BindingKind.Color)]
        public int ColorOverdue = Color.Orchid.ToArgb();
        [SettingNode("Appearance", "Importance Icons", "Text Displacement (X)", "(with enabled icons)", BindingKind.Integer)]
        public int ImportanceIconsTextOffset = 30;
        [SettingNode("Appearance", "Importance Icons", "X Position", "", BindingKind.Integer)]
        public int ImportanceIconsOffsetX = 8;
        [SettingNode("Appearance", "Importance Icons", "Y Position", "", BindingKind.Integer)]
        public int ImportanceIconsOffsetY = 13;
        [SettingNode("Appearance", "Line 1", "X Position", "", BindingKind.Integer)]
        public int Line1OffsetX = 20;
        [SettingNode("Appearance", "Line 1", "Y Position", "", BindingKind.Integer)]
        public int Line1OffsetY = 7;
        [SettingNode("Appearance", "Line 1", "Font size", "", BindingKind.Integer)]
        public int Line1FontSize = 9;
        [SettingNode("Appearance", "Line 1", "Bold text", "", BindingKind.Boolean)]
        public bool Line1UseBold = true;
        [SettingNode("Appearance", "Line 2", "X Position", "", BindingKind.Integer)]
        public int Line2OffsetX = 20;
        [SettingNode("Appearance", "Line 2", "Y Position", "", BindingKind.Integer)]
        public int Line2OffsetY = 36;
        [SettingNode("Appearance", "Line 2", "Font size", "", BindingKind.Integer)]
        public int Line2FontSize = 6;
        [SettingNode("Appearance", "Line 2", "Italic text", "", BindingKind.Boolean)]
        public bool Line2UseItalic = true;
        [SettingNode("Appearance", "Subject", "Visible characters", "", BindingKind.Integer)]
        public int SubjectCharactersVisible = 30;
        [SettingNode("Appearance", "Due date", "On second line", "", BindingKind.Boolean, "due1")]
        public bool ShowDueLine2 = true;
        [SettingNode("Appearance", "Due date", "Show label", "(before date)", BindingKind.Boolean)]
        public bool ShowDueLabel = true;
        [SettingNode("Appearance", "Start date", "On second line", "", BindingKind.Boolean, "start1")]
        public bool ShowStartLine2 = true;
        [SettingNode("Appearance", "Start date", "Show label", "(before date)", BindingKind.Boolean)]
        public bool ShowStartLabel = true;
        [SettingNode("Appearance", "Other", "Indicate body text", "", BindingKind.Boolean)]
        public bool IndicateBodyText = true;
        [SettingNode("Appearance", "Other", "Indicate reminder", "", BindingKind.Boolean)]
        public bool IndicateReminder = true;
        [SettingNode("Options", "Filter", "Active", "", BindingKind.Boolean, "list1")]
        public bool ShowIncomplete = true;

        public List<String> HiddenOutlook = new List<String>();
        public List<String> ShownOutlook = new List<String>();

        [SettingNode("Options", "Group by", "Outlook categories", "", BindingKind.Boolean, "group1")]
        public bool CategoriesOutlook = true;
        [SettingNode("Options", "Sort Type", "Alphabetically", "", BindingKind.Boolean, "sort1")]
        public bool SortAlphabetically = true;
        [SettingNode("Options", "Sort Order", "Ascending", "", BindingKind.Boolean, "sort2")]
        public bool SortAscending = true;

        #endregion

        #region Methods-

        /// <summary>
        /// Load settings from file, or use defaults when no file could be read.
        /// </summary>
        public static void LoadSettings()
        {
            // The path is the application directory joined with a file name from the string table;
            // SaveSettings uses the same key, so both read and write the same file.
            State.Settings = XmlStorage.LoadFromXmlFile<Settings>(State.PathDirectory + StringTable.GetString(843172660));
            // A null result means no usable object came back; fresh defaults are used, and the
            // early return keeps SettingsWereLoadedFromFile false.
            if (State.Settings == null)
            {
                State.Settings = new Settings();
                return;
            }
            State.Settings.SettingsWereLoadedFromFile = true;
        }

        /// <summary>
        /// Rebuild the settings tree from the current settings.
        /// </summary>
        public static void PopulateTree()
        {
            // The old tree's dictionary is emptied before the tree is replaced, so anything still
            // holding the old AttributeIndex sees no categories.
            if (State.SettingsTree != null)
            {
                State.SettingsTree.entriesByCategory.Clear();
            }
            State.SettingsTree = new AttributeIndex();
            // Initialise must come first because the three collections are null until it runs.
            // LoadAttributes then points each SettingNode's Value at State.Settings, and
            // BuildIndex groups the nodes by GroupKey. Calling this again after State.Settings is
            // replaced is what makes the tree refer to the new object.
            State.SettingsTree.Initialise();
            State.SettingsTree.LoadAttributes(State.Settings);
            State.SettingsTree.BuildIndex();
        }

        /// <summary>
        /// Save settings to file.
        /// </summary>
        public static void SaveSettings()
        {
            // The version is set on the object before writing, so the saved file records
            // State.Version.
            State.Settings.SettingsVersion = State.Version;
            XmlStorage.SaveToXmlFile(State.Settings, State.PathDirectory + StringTable.GetString(843172660));
        }

        /// <summary>
        /// Copy the settings, also copying nested settings fields.
        /// </summary>
        public virtual Settings DeepClone()
        {
            // MemberwiseClone copies every field value, so value-type fields are independent, but
            // reference fields still point at the source's objects.
            Settings clone = (Settings)this.MemberwiseClone();
            Type type = clone.GetType();
            FieldInfo[] fields = type.GetFields();
            // Only fields whose current value is a Settings get replaced by a recursive copy.
            // Because GetType is taken from the clone, public fields added by a derived class are
            // checked too. Other reference fields, such as HiddenOutlook and ShownOutlook, stay
            // shared between the clone and its source.
            foreach (FieldInfo field in fields)
            {
                Object value = field.GetValue(this);
                if (value is Settings)
                {
                    Settings nested = (Settings)value;
                    Settings nestedClone = nested.DeepClone();
                    field.SetValue(clone, nestedClone);
                }
            }
            return clone;
        }

        #endregion
    }
}
