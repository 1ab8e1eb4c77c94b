/*
 * Shows the Pocket Outlook task store as a touch list, either ungrouped or split into sections by
 * Outlook category or by importance, chosen by settings. Main_Load opens an OutlookSession and
 * stores it and its task collection in State, then RefreshTasks rebuilds the list: it clears it,
 * resets the row counters, emits a section header per group via AddCategory and a row per visible
 * task via AddTask, and ends with a header item. Menu handlers, filter pickers and the category
 * bar change State.Settings, call RefreshTasks and save the settings. The category button's text
 * doubles as the current category, with the uncategorised label standing for the empty string.
 */
using System;
using System.Text;
using System.Linq;
using System.Diagnostics;

using System.Collections;
using System.Collections.Generic;

using System.Windows.Forms;
using System.Drawing;

using Microsoft.WindowsCE.Forms;
using Microsoft.WindowsMobile.PocketOutlook;

using pTasks;

/// <summary>
/// Main task list form.
/// </summary>
public sealed class TaskListForm3 : Form
{
    /// <summary>
    /// The InputPanel is constructed with this container, so Dispose releases it along with the
    /// form.
    /// </summary>
    private System.ComponentModel.IContainer components = null;
    private MainMenu MainMenu;
    
    private ValtaTia.ManilaDotNetSDK.KListControl TaskList;
    private MenuItem menuItem1;
    private MenuItem menuItem10;
    private MenuItem menuItem11;
    private MenuItem menuItem12;
    private MenuItem menuItem13;
    private ValtaTia.ManilaDotNetSDK.ManilaButton ButtonAdd;
    public Microsoft.WindowsCE.Forms.InputPanel InputPanel;
    
    public ValtaTia.ManilaDotNetSDK.ManilaNewTextBox TaskEntryBox;
    public TextBox extraTextBox;
    
    public Panel quickEntryPanel;
    private MenuItem menuItem15;
    private MenuItem menuItem16;
    private MenuItem menuItem19;
    private MenuItem menuItem2;
    private MenuItem menuItem20, menuItem21, menuItem22, menuItem23, menuItem24, menuItem26;
    private MenuItem menuItem3;
    private MenuItem menuItem4;
    private MenuItem menuItem5;
    private MenuItem menuItem6;
    private MenuItem menuItem7;
    private MenuItem menuItem8;
    private MenuItem menuItem9;

    public Panel categoryPanel;
    private ValtaTia.ManilaDotNetSDK.ManilaButton ButtonCategory;
    private Label label1;
    private ValtaTia.ManilaDotNetSDK.ManilaButton ButtonCategoryHidden;

    #region Global variables
    /// <summary>
    /// Get and set the number of tasks shown.
    /// </summary>
    private int TotalCount = 0, RealCount = 0;

    // Ensures that the input panel does not pop up at program start.
    private bool InputPop = false;
    #endregion 

    public TaskListForm3()
    {
        InitializeComponent();

        UiTranslator.TranslateMenu(this.MainMenu);
        UiTranslator.TranslateControl(this.categoryPanel);
        UiTranslator.TranslateControl(this.quickEntryPanel);

        // Builds State.SettingsTree, whose category lists the Task menu popup reads; ShowForm
        // rebuilds it after dialogs opened with populateTree true.
        Settings.PopulateTree();

        // Focus lands on the inner TextBox1, so its events drive the input panel, in addition to
        // the wrapper's Click and LostFocus hooked in InitializeComponent.
        this.TaskEntryBox.TextBox1.GotFocus += new EventHandler(TaskEntry_GotFocus);
        this.TaskEntryBox.TextBox1.LostFocus += new EventHandler(TaskEntry_LostFocus);
        
        // Starts uncategorised; GetCategory maps this label back to an empty string.
        this.ButtonCategory.Text = State.GuiText.UncategorisedText;
    }

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
        if (disposing && (components != null))
        {
            components.Dispose();
        }
        base.Dispose(disposing);
    }

    #region Windows Form Designer generated code
    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
        this.components = new System.ComponentModel.Container();
        this.MainMenu = new MainMenu();
        this.menuItem1 = new MenuItem();
        this.menuItem2 = new MenuItem();
        this.menuItem3 = new MenuItem();
        this.menuItem10 = new MenuItem();
        this.menuItem21 = new MenuItem();
        this.menuItem22 = new MenuItem();
        this.menuItem4 = new MenuItem();
        this.menuItem20 = new MenuItem();
        this.menuItem8 = new MenuItem();
        this.menuItem19 = new MenuItem();
        this.menuItem15 = new MenuItem();
        this.menuItem16 = new MenuItem();
        this.menuItem26 = new MenuItem();
        this.menuItem7 = new MenuItem();
        this.menuItem12 = new MenuItem();
        this.menuItem9 = new MenuItem();
        this.menuItem23 = new MenuItem();
        this.menuItem24 = new MenuItem();
        this.menuItem6 = new MenuItem();
        this.menuItem11 = new MenuItem();
        this.TaskList = new ValtaTia.ManilaDotNetSDK.KListControl();
        this.quickEntryPanel = new Panel();
        this.extraTextBox = new TextBox();
        this.TaskEntryBox = new ValtaTia.ManilaDotNetSDK.ManilaNewTextBox();
        this.ButtonAdd = new ValtaTia.ManilaDotNetSDK.ManilaButton();
        this.InputPanel = new Microsoft.WindowsCE.Forms.InputPanel(this.components);
        this.menuItem13 = new MenuItem();
        this.categoryPanel = new Panel();
        this.ButtonCategory = new ValtaTia.ManilaDotNetSDK.ManilaButton();
        this.label1 = new Label();
        this.ButtonCategoryHidden = new ValtaTia.ManilaDotNetSDK.ManilaButton();
        this.quickEntryPanel.SuspendLayout();
        this.categoryPanel.SuspendLayout();
        this.SuspendLayout();
        //
        // MainMenu
        //
        this.MainMenu.MenuItems.Add(this.menuItem1);
        this.MainMenu.MenuItems.Add(this.menuItem2);
        //
        // menuItem1
        //
        this.menuItem1.Text = "Settings";
        this.menuItem1.Click += new System.EventHandler(this.menuItem1_Click);
        //
        // menuItem2
        //
        this.menuItem2.MenuItems.Add(this.menuItem3);
        this.menuItem2.MenuItems.Add(this.menuItem10);
        this.menuItem2.MenuItems.Add(this.menuItem21);
        this.menuItem2.MenuItems.Add(this.menuItem22);
        this.menuItem2.MenuItems.Add(this.menuItem4);
        this.menuItem2.MenuItems.Add(this.menuItem20);
        this.menuItem2.MenuItems.Add(this.menuItem8);
        this.menuItem2.MenuItems.Add(this.menuItem19);
        this.menuItem2.MenuItems.Add(this.menuItem15);
        this.menuItem2.MenuItems.Add(this.menuItem7);
        this.menuItem2.MenuItems.Add(this.menuItem12);
        this.menuItem2.MenuItems.Add(this.menuItem13);
        this.menuItem2.MenuItems.Add(this.menuItem6);
        this.menuItem2.MenuItems.Add(this.menuItem11);
        this.menuItem2.Text = "Task";
        this.menuItem2.Popup += new EventHandler(menuItem2_Popup);
        //
        // menuItem3
        //
        this.menuItem3.Text = "Get Tasks";
        this.menuItem3.Click += new System.EventHandler(this.menuItem3_Click_1);
        //
        // menuItem10
        //
        this.menuItem10.Text = StringTable.GetString(843170423);
        //
        // menuItem21
        //
        this.menuItem21.Text = "Actioned on";
        this.menuItem21.Click += new System.EventHandler((Object s, EventArgs args) =>
            {
                TaskListForm selectForm = new TaskListForm();
                selectForm.Mode = TaskListForm.SelectionAction.DeleteTasks;
                ShowForm(selectForm, true);
            });
        //
        // menuItem22
        //
        this.menuItem22.Text = "Due on";
        this.menuItem22.Click += new System.EventHandler((Object s, EventArgs args) =>
            {
                TaskListForm selectForm = new TaskListForm();
                selectForm.Mode = TaskListForm.SelectionAction.ChangeCategories;
                ShowForm(selectForm, true);
            });
        //
        // menuItem4
        //
        this.menuItem4.Text = StringTable.GetString(843170423);
        //
        // menuItem20
        //
        this.menuItem20.Text = "Hide";
        //
        // menuItem8
        //
        this.menuItem8.Text = StringTable.GetString(843171622);
        //
        // menuItem19
        //
        this.menuItem19.Text = StringTable.GetString(843170423);
        //
        // menuItem15
        //
        this.menuItem15.MenuItems.Add(this.menuItem16);
        this.menuItem15.MenuItems.Add(this.menuItem26);
        this.menuItem15.Text = StringTable.GetString(843171642);
        //
        // menuItem16
        //
        this.menuItem16.Text = StringTable.GetString(843171652);
        this.menuItem16.Click += new EventHandler(menuItem16_Click);
        //
        // menuItem26
        //
        this.menuItem26.Text = StringTable.GetString(843171674);
        this.menuItem26.Click += new EventHandler(menuItem26_Click);
        //
        // menuItem7
        //
        this.menuItem7.Text = StringTable.GetString(843170423);
        //
        // menuItem12
        //
        this.menuItem12.MenuItems.Add(this.menuItem9);
        this.menuItem12.Text = "Debug";
        //
        // menuItem9
        //
        this.menuItem9.MenuItems.Add(this.menuItem23);
        this.menuItem9.MenuItems.Add(this.menuItem24);
        this.menuItem9.Text = StringTable.GetString(843171682);
        //
        // menuItem23
        //
        this.menuItem23.Text = StringTable.GetString(843171724);
        this.menuItem23.Click += new System.EventHandler((Object s, EventArgs args) =>
            {
                UiTranslator.SaveMissingTranslations();
            });
        //
        // menuItem24
        //
        this.menuItem24.Text = StringTable.GetString(843171734);
        this.menuItem24.Click += new System.EventHandler(this.ShowCategories);
        //
        // menuItem6
        //
        this.menuItem6.Text = "About";
        this.menuItem6.Click += new System.EventHandler(menuItem6_Click);
        //
        // menuItem11
        //
        this.menuItem11.Text = "Exit";
        this.menuItem11.Click += new System.EventHandler(this.menuItem11_Click_1);
        //
        // TaskList
        //
        this.TaskList.Dock = DockStyle.Fill;
        this.TaskList.Location = new System.Drawing.Point(0, 104);
        this.TaskList.Name = "TaskList";
        this.TaskList.Size = new System.Drawing.Size(480, 432);
        this.TaskList.TabIndex = 0;
        this.TaskList.MouseDown += new MouseEventHandler((Object s, MouseEventArgs args) =>
            {
                if (State.frmMain.InputPanel.Enabled)
                    State.frmMain.InputPanel.Enabled = false;

                if(State.frmMain.TaskEntryBox.TextBox1.Focused)
                    State.frmMain.extraTextBox.Focus();
            });
        //
        // PanelPersonalize
        //
        this.quickEntryPanel.BackColor = System.Drawing.Color.Silver;
        this.quickEntryPanel.Controls.Add(this.TaskEntryBox);
        this.quickEntryPanel.Controls.Add(this.ButtonAdd);
        this.quickEntryPanel.Controls.Add(this.extraTextBox);
        this.quickEntryPanel.Dock = DockStyle.Top;
        this.quickEntryPanel.Location = new System.Drawing.Point(0, 0);
        this.quickEntryPanel.Name = "PanelPersonalize";
        this.quickEntryPanel.Size = new System.Drawing.Size(480, 58);
        this.quickEntryPanel.Visible = false;
        //
        // TextboxMultiLine
        //
        this.extraTextBox.Location = new System.Drawing.Point(410, 15);
        this.extraTextBox.Multiline = true;
        this.extraTextBox.Name = "TextboxMultiLine";
        this.extraTextBox.Size = new System.Drawing.Size(52, 22);
        this.extraTextBox.TabIndex = 3;
        //
        // TaskEntry
        //
        this.TaskEntryBox.Location = new System.Drawing.Point(3, 6);
        this.TaskEntryBox.Name = "TaskEntry";
        this.TaskEntryBox.Size = new System.Drawing.Size(368, 46);
        this.TaskEntryBox.TabIndex = 1;
        this.TaskEntryBox.Click += new System.EventHandler(TaskEntry_GotFocus);
        this.TaskEntryBox.LostFocus += new System.EventHandler(TaskEntry_LostFocus);
        //
        // ButtonAdd
        //
        this.ButtonAdd.Font = new System.Drawing.Font("Segoe UI", 10F, System.Drawing.FontStyle.Regular);
        this.ButtonAdd.Location = new System.Drawing.Point(376, 6);
        this.ButtonAdd.Name = "ButtonAdd";
        this.ButtonAdd.Size = new System.Drawing.Size(97, 46);
        this.ButtonAdd.TabIndex = 2;
        this.ButtonAdd.Text = "Add";
        this.ButtonAdd.Click += new System.EventHandler((Object s, EventArgs args) =>
            {
                if (this.TaskEntryBox.Text.Length == 0)
                    return;

                Task t = CreateTask(this.TaskEntryBox.Text);

                if (this.ButtonCategory.Text != State.GuiText.UncategorisedText)
                    t.Categories = this.ButtonCategory.Text;

                State.Tasks.Add(t);

                this.TaskEntryBox.Text = String.Empty;

                RefreshTasks();
            });
        //
        // menuItem13
        //
        this.menuItem13.Text = StringTable.GetString(843171370);
        this.menuItem13.Click += new System.EventHandler((Object s, EventArgs args) =>
            {
                UpdateChecker.CheckForUpdates(true);
            });

        //
        // PanelCategory
        //
        this.categoryPanel.BackColor = System.Drawing.Color.Silver;
        this.categoryPanel.Controls.Add(this.ButtonCategory);
        this.categoryPanel.Controls.Add(this.label1);
        this.categoryPanel.Controls.Add(this.ButtonCategoryHidden);
        this.categoryPanel.Dock = DockStyle.Top;
        this.categoryPanel.Location = new System.Drawing.Point(0, 58);
        this.categoryPanel.Name = "PanelCategory";
        this.categoryPanel.Size = new System.Drawing.Size(480, 46);

        //
        // ButtonCategory
        //
        this.ButtonCategory.Anchor = ((AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
        this.ButtonCategory.Font = new System.Drawing.Font("Segoe UI", 8F, System.Drawing.FontStyle.Regular);
        this.ButtonCategory.Location = new Point(83, 2);
        this.ButtonCategory.Name = "ButtonCategory";
        this.ButtonCategory.Size = new System.Drawing.Size(241, 39);
        this.ButtonCategory.TabIndex = 12;
        this.ButtonCategory.Tag = "Menu";
        this.ButtonCategory.Click += new System.EventHandler(this.ButtonCategory_Click);
        //
        // label1
        //          
        this.label1.Font = new System.Drawing.Font("Segoe UI", 8F, System.Drawing.FontStyle.Regular);
        this.label1.Location = new System.Drawing.Point(1, 8);
        this.label1.Name = "label1";
        this.label1.Size = new System.Drawing.Size(79, 25);
        this.label1.Text = "Category:";
        //
        // ButtonCategoryHidden
        //
        this.ButtonCategoryHidden.Anchor = ((AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
        this.ButtonCategoryHidden.Font = new System.Drawing.Font("Segoe UI", 8F, System.Drawing.FontStyle.Regular);
        this.ButtonCategoryHidden.Location = new Point(330, 2);
        this.ButtonCategoryHidden.Name = "ButtonCategoryHidden";
        this.ButtonCategoryHidden.Size = new System.Drawing.Size(143, 39);
        this.ButtonCategoryHidden.TabIndex = 12;
        this.ButtonCategoryHidden.Tag = String.Empty;
        this.ButtonCategoryHidden.Text = "Hide";
        this.ButtonCategoryHidden.Click += new EventHandler(this.ButtonCategoryHidden_Click);

        //
        // Main
        //
        this.AutoScaleDimensions = new System.Drawing.SizeF(192F, 192F);
        this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
        this.AutoScroll = true;
        this.ClientSize = new System.Drawing.Size(480, 536);
        this.Controls.Add(this.TaskList);
        this.Controls.Add(this.categoryPanel);
        this.Controls.Add(this.quickEntryPanel);
        this.Location = new System.Drawing.Point(0, 52);
        this.Menu = this.MainMenu;
        this.Name = "Main";
        this.Text = "TaskList";
        this.Load += new EventHandler(Main_Load);
        this.Closing += new System.ComponentModel.CancelEventHandler(Main_Closing);
        this.quickEntryPanel.ResumeLayout(false);
        this.categoryPanel.ResumeLayout(false);
        this.ResumeLayout(false);
    }
    #endregion

    #region Main methods

    /// <summary>
    /// The category panel can only show while quick entry is allowed. Example: AllowTaskEntry true
    /// and QuickCategoryField false shows the entry panel and hides the category panel;
    /// AllowTaskEntry false hides both whatever QuickCategoryField says. Nothing is assigned when
    /// both panels already match.
    /// </summary>
    public void UpdateVisibility()
    {
        if (this.quickEntryPanel.Visible != State.Settings.AllowTaskEntry || this.categoryPanel.Visible != State.Settings.QuickCategoryField)
        {
            if (State.Settings.AllowTaskEntry)
            {
                this.quickEntryPanel.Visible = true;
                this.categoryPanel.Visible = State.Settings.QuickCategoryField;
            }
            else
                this.quickEntryPanel.Visible = this.categoryPanel.Visible = false;
        }
    }

    public void RefreshTasks()
    {
        // Same test ButtonCategoryHidden_Click uses: any entry in either filter list means the
        // button clears filters, otherwise it filters to the current category.
        if((State.Settings.HiddenOutlook.Count > 0 | State.Settings.ShownOutlook.Count > 0))
            this.ButtonCategoryHidden.Text = "Clear";
        else
            this.ButtonCategoryHidden.Text = "Hide";

        UpdateVisibility();

        // Clears the object in existence
        this.TaskList.Clear();
        this.TaskList.BackColor = Color.LightGray;

        // Reset before any row is added so indexes start at 0 on every rebuild.
        TotalCount = RealCount = 0;

        if (State.Settings.CategoriesNone)
            this.AddTasks(State.Session.Tasks.Items);
        else
        {
            // stores category names
            List<string> cats = new List<string>();
            Dictionary<string, List<Task>> catTasks;

            if (State.Settings.CategoriesOutlook)
            {
                // Category names are sorted; an empty key, if present, sorts first and is labelled
                // uncategorised by AddCategory.
                catTasks = TaskQueries.GroupByCategory(true);
                cats = new List<string>(catTasks.Keys);
                cats.Sort();
            }
            else
            {
                // Importance groups are added in a fixed order and only when present, so a group
                // with no tasks gets no header.
                catTasks = TaskQueries.GroupByImportance();
                
                if (catTasks.ContainsKey(StringTable.GetString(843171490)))
                    cats.Add(StringTable.GetString(843171490));

                if (catTasks.ContainsKey(StringTable.GetString(843171509)))
                    cats.Add(StringTable.GetString(843171509));

                if (catTasks.ContainsKey(StringTable.GetString(843171530)))
                    cats.Add(StringTable.GetString(843171530));
            }

            // Each header is added right before its tasks so row indexes follow display order.
            foreach (string name in cats)
            {
                this.AddCategory(name);
                this.AddTasks(catTasks[name]);
            }
        }

        // The closing header item gets the empty-list text only when no task row was added.
        // Example: one category whose tasks are all hidden yields a section header, RealCount 0,
        // and the empty text.
        ListItemFactory.AddHeaderItem(RealCount == 0 ? State.GuiText.EmptyListText : String.Empty, this.TaskList, TotalCount);
    }

    // start heading methods

    /// <summary>
    /// Pass an item collection and it copies it if required and hides the tasks flagged as hidden.
    /// </summary>
    /// <param name="tasks">Tasks to add to display list</param>
    private void AddTasks(Object tasks)
    {
        // Takes Object so both the session's item collection and a grouped List<Task> can be
        // passed; every element is cast to Task by the foreach.
        List<Task> visible = new List<Task>();

        foreach (Task task in (IEnumerable)tasks)
        {
            if (!TaskQueries.IsHidden(task, true))
                visible.Add(task);
        }

        foreach (Task task in TaskQueries.SortTasks(visible))
            AddTask(task);
    }

    /// <summary>
    /// Importance group names are translated for display; Outlook category names are shown as
    /// stored.
    /// </summary>
    private void AddCategory(string category)
    {
        if (category == String.Empty)
            category = State.GuiText.UncategorisedText;
        else if (State.Settings.CategoriesImportance)
            category = UiTranslator.Translate(category);

        SectionHeaderItem header = new SectionHeaderItem();

        // Headers take a row index but do not count toward RealCount.
        header.YIndex = TotalCount++;

        header.MainText = category;
        header.InitializeStyle();
        this.TaskList.AddItem(header);
    }

    private void AddTask(Task task)
    {
        // Task rows advance both counters and let the user toggle completion from the list.
        ++RealCount;

        ListItemFactory.AddTaskItem(task, this.TaskList, TotalCount++, false).CanToggleComplete = true;
    }

    #endregion // end main methods

    #region Events and Event helpers
    public void ExitApplication()
    {
        // When called off the UI thread, the method re-invokes itself on the thread owning
        // TextBox1 and returns, so disposal and exit run on the UI thread.
        if (this.TaskEntryBox.TextBox1.InvokeRequired)
        {
            this.TaskEntryBox.TextBox1.Invoke(new MethodInvoker(ExitApplication));
            return;
        }

        // Release resources pertaining to values within State.Session.
        State.Session.Dispose();

        // Release TextBox resources as the program exits.
        this.TaskEntryBox.TextBox1.Dispose();

        Application.Exit();
    }

    private void Main_Load(Object sender, EventArgs e)
    {
        // Removes the Debug submenu from the Task menu at load, so its entries cannot be reached.
        this.menuItem2.MenuItems.Remove(this.menuItem12);

        // The session must exist before State.Tasks is taken from it and before RefreshTasks reads
        // its tasks.
        State.Session = new OutlookSession();

        State.Tasks = State.Session.Tasks.Items;

        InputPop = true;

        this.RefreshTasks();
    }

    private void Main_Closing(Object sender, System.ComponentModel.CancelEventArgs e)
    {
        this.TaskEntryBox.TextBox1.Dispose();
    }

    private void TaskEntry_GotFocus(Object sender, EventArgs e)
    {
        if (InputPop)
            this.InputPanel.Enabled = true;
    }

    private void TaskEntry_LostFocus(Object sender, EventArgs e)
    {
        this.InputPanel.Enabled = false;
    }

    #endregion // end events

    #region Callback wrapper methods

    /// <summary>
    /// Creates a new PocketOutlook Task.
    /// </summary>
    /// <param name="sTask">A string containing the new Task name.</param>
    /// <returns>A Task with only the Subject property and ReminderSet set.</returns>
    public static Task CreateTask(String sTask)
    {
        // The task is not stored here; the Add button's handler sets its category and adds it to
        // State.Tasks.
        Task new_task = new Task();

        new_task.Subject = sTask;
        new_task.ReminderSet = false;

        return new_task;
    }

    private void menuItem2_Popup(object sender, EventArgs e)
    {
        // Opening the menu hides the on-screen keyboard.
        this.InputPanel.Enabled = false;

        // Both submenus are rebuilt on every popup so they reflect current settings; clearing
        // first keeps entries from stacking up across popups.
        this.menuItem20.MenuItems.Clear();
        this.menuItem8.MenuItems.Clear();

        foreach (SettingNode item in State.SettingsTree.entriesByCategory["Filter"])
        {
            this.menuItem20.MenuItems.Add(SettingsMenuHelper.CreateMenuItem(item, new EventHandler((Object s, EventArgs args) =>
                {
                    SettingsMenuHelper.ApplyMenuSelection(s, "Filter");
                })));
        }

        foreach (SettingNode item in State.SettingsTree.entriesByCategory[StringTable.GetString(843171184)])
        {
            this.menuItem8.MenuItems.Add(SettingsMenuHelper.CreateMenuItem(item, new EventHandler(this.SetTaskParameter)));
        }

        // The two category picker entries are appended after the filter setting entries.
        AddFilterItems();
    }

    private void AddFilterItems()
    {
        MenuItem hiddenItem = new MenuItem();
        hiddenItem.Text = State.GuiText.HiddenCategories;
        // The check mark shows whether a hidden-category filter is active.
        hiddenItem.Checked = State.Settings.HiddenOutlook.Count > 0;
        hiddenItem.Click += new EventHandler((Object s, EventArgs args) =>
            {
                // Snapshot taken because the picker is handed the live settings list.
                List<string> previous = new List<string>(State.Settings.HiddenOutlook);

                CategoryPickerForm picker = new CategoryPickerForm(State.Settings.HiddenOutlook, State.GuiText.HiddenCategories);
                picker.ShowDialog();

                List<string> selected = picker.selectedCategories;
                picker.Dispose();

                // An unchanged selection returns without refreshing or saving.
                if (selected != null && previous.SequenceEqual(selected))
                    return;

                // Hidden and shown filters exclude each other: choosing one empties the other.
                State.Settings.ShownOutlook = new List<string>();
                State.Settings.HiddenOutlook = selected;
                RefreshTasks();
                Settings.SaveSettings();
            });
        this.menuItem20.MenuItems.Add(hiddenItem);

        MenuItem shownItem = new MenuItem();
        shownItem.Text = State.GuiText.ShownCategories;
        shownItem.Checked = State.Settings.ShownOutlook.Count > 0;
        shownItem.Click += new EventHandler(FilterShown_Click);
        this.menuItem20.MenuItems.Add(shownItem);
    }

    /// <summary>
    /// Mirror of the hidden-category handler for the shown-category filter.
    /// </summary>
    private void FilterShown_Click(object sender, EventArgs e)
    {
        List<string> previous = new List<string>(State.Settings.ShownOutlook);

        CategoryPickerForm picker = new CategoryPickerForm(State.Settings.ShownOutlook, State.GuiText.ShownCategories);
        picker.ShowDialog();

        List<string> selected = picker.selectedCategories;
        picker.Dispose();

        if (selected != null && previous.SequenceEqual(selected))
            return;

        State.Settings.HiddenOutlook = new List<string>();
        State.Settings.ShownOutlook = selected;
        RefreshTasks();
        Settings.SaveSettings();
    }

    private void ButtonCategoryHidden_Click(object sender, EventArgs e)
    {
        // Any active filter is cleared; otherwise the list is limited to the category on the
        // button, which is the empty string when uncategorised. Settings are saved in both cases.
        if ((State.Settings.HiddenOutlook.Count > 0 | State.Settings.ShownOutlook.Count > 0))
        {
            State.Settings.HiddenOutlook = new List<String>();
            State.Settings.ShownOutlook = new List<String>();
            this.RefreshTasks();
        }
        else
        {
            State.Settings.ShownOutlook.Add(GetCategory());
            this.RefreshTasks();
        }

        Settings.SaveSettings();
    }

    private void ButtonCategory_Click(Object sender, EventArgs args)
    {
        // Lets pending messages run before the modal picker opens and after it closes.
        Application.DoEvents();

        // Leaving it as a modal dialog!
        CategoryPickerForm3 sc = new CategoryPickerForm3(this.GetCategory());
        sc.ShowDialog();
        sc.Dispose();

        // The chosen category is read from a static on the picker class, so it is still available
        // after the picker is disposed.
        this.SetCategory(CategoryPickerForm3.SelectedCategory);

        Application.DoEvents();
    }

    public void SetCategory(string category)
    {
        // Example: SetCategory with an empty string shows the uncategorised label, and GetCategory
        // then returns the empty string again.
        this.ButtonCategory.Text = category == String.Empty ? State.GuiText.UncategorisedText : category;
    }

    public string GetCategory()
    {
        if (this.ButtonCategory.Text != State.GuiText.UncategorisedText)
            return this.ButtonCategory.Text;

        return String.Empty;
    }

    /// <summary>
    /// Offers to restart the program when the interface language has changed.
    /// </summary>
    private void ShowLanguage(Settings.SettingLanguage previousLanguage)
    {
        // Compared against the language captured before the settings dialog opened; Button2 means
        // restart now.
        if (State.Settings.InterfaceLanguage != previousLanguage)
        {
            ValtaTia.ManilaDotNetSDK.ManilaMessageBoxHelper.Result answer;

            answer = MessageBoxes.ShowMessageBox(State.GuiText.RestartMessage, "Settings5.txt", State.GuiText.RestartPersonalise, State.GuiText.RestartNow);

            if (answer == ValtaTia.ManilaDotNetSDK.ManilaMessageBoxHelper.Result.Button2)
            {
                ProcessStartInfo processStartInfo = new ProcessStartInfo();
                // Starts pHelper.exe from the program directory without the shell, then exits this
                // instance.
                processStartInfo.FileName = State.PathDirectory + @"\pHelper.exe";

                processStartInfo.UseShellExecute = false;

                global::System.Diagnostics.Process.Start(processStartInfo);

                this.ExitApplication();
            }
        }
    }

    /// <summary>
    /// Modal dialogs are disposed and the list rebuilt afterwards, so any setting change shows at
    /// once.
    /// </summary>
    private void ShowForm(Form form, bool populateTree)
    {
        form.ShowDialog();
        form.Dispose();

        RefreshTasks();

        if (populateTree)
            Settings.PopulateTree();
    }

    private void ShowCategories(object sender, EventArgs e)
    {
        Form frmCategories = new TaskListForm2();

        frmCategories.Dispose();

        frmCategories = new EntryForm(String.Empty);

        frmCategories.Dispose();

        frmCategories = new CategoryPickerForm3(String.Empty);

        frmCategories.Dispose();

        frmCategories = new TaskEditorForm();

        frmCategories.Dispose();

        frmCategories = new SettingsForm();
        
        frmCategories.Dispose();
    }

    #endregion // end callback helpers

    private void menuItem16_Click(object sender, EventArgs e)
    {
        // Captured before the dialog so ShowLanguage can detect a change.
        Settings.SettingLanguage language = State.Settings.InterfaceLanguage;

        ShowForm(new SettingsForm(), true);

        ShowLanguage(language);
    }

    private void menuItem26_Click(object sender, EventArgs e)
    {
        ShowForm(new TaskListForm2(), true);
    }

    #region TaskList immediate commands

    private void menuItem1_Click(object sender, EventArgs e)
    {
        ShowForm(new TaskEditorForm(), false);
    }

    private void menuItem3_Click_1(object sender, EventArgs e)
    {
        this.RefreshTasks();
    }

    private void menuItem6_Click(object sender, EventArgs e)
    {
        String text = String.Concat(StringTable.GetString(843171548), State.Version, StringTable.GetString(843171539));

        // The translation credit is appended only for languages other than English and Custom.
        if (State.Settings.InterfaceLanguage != Settings.SettingLanguage.English && State.Settings.InterfaceLanguage != Settings.SettingLanguage.Custom)
        {
            text += StringTable.GetString(843171073) + State.GuiText.Credit;
        }

        MessageBoxes.ShowMessageBox(State.GuiText.AboutTitleText, text, State.GuiText.Website);
    }


    private void menuItem11_Click_1(object sender, EventArgs e)
    {
        this.ExitApplication();
    }

    #endregion

    #region Menu loopback

    private void SetTaskParameter(object sender, EventArgs e)
    {
        // Uses the same settings category key from which menuItem2_Popup builds these menu
        // entries.
        SettingsMenuHelper.ApplyMenuSelection(sender, StringTable.GetString(843171184));
    }

    #endregion

}
