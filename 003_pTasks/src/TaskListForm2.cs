/*
 * Shows the settings held in the settings tree as an editable list, with the tasks that are not
 * hidden in a second list below it. The constructor rebuilds State.SettingsTree. The Load handler
 * then snapshots State.Settings, adds a separator for each category that holds matching nodes
 * followed by those nodes, and fills the actions list. OK writes the accessors gathered in
 * LinksCollection back through PersistItems, while Cancel restores the snapshot as State.Settings.
 * Both then call CancelAndClose, which releases the lists and closes the form.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.WindowsMobile.PocketOutlook;
using ValtaTia.ManilaDotNetSDK;
using pTasks;

/// <summary>
/// Settings Form.
/// </summary>
public sealed class TaskListForm2 : Form
{
    private IContainer components;
    private KListControl keyControl;
    private ManilaHeader mhdHeader;
    private MainMenu mnuMain;
    private MenuItem mnuOptions;
    private MenuItem mnuActions;
    private KListControl keyControlActions;
    private MenuItem mnuOptionsCancel;
    private MenuItem mnuOptionsOk;
    private Panel panelUpdate;
    /// <summary>
    /// Next free row index in keyControl; each added row takes the current value and then
    /// increments it.
    /// </summary>
    private int nodesVisibleMain = 0;
    private int nodesVisibleActions = 0;
    /// <summary>
    /// Filled by PropertyBindingHelper.AddItem during load, read by PersistItems, and emptied when
    /// the form closes.
    /// </summary>
    private readonly List<ISettingAccessor> LinksCollection = new List<ISettingAccessor>();
    /// <summary>
    /// Copy of State.Settings taken at load, which Cancel puts back as State.Settings.
    /// </summary>
    private Settings originalSettings;

    /// <summary>
    /// Initialises a new instance of the Settings Form.
    /// </summary>
    public TaskListForm2()
    {
        InitializeComponent();

        UiTranslator.TranslateControl(mhdHeader);
        UiTranslator.TranslateMenu(mnuMain);

        mhdHeader.Text = State.GuiText.ConfirmText;
        // Rebuilds State.SettingsTree before the Load handler reads it, so the listed nodes come
        // from the current State.Settings object.
        Settings.PopulateTree();
    }

    protected override void Dispose(bool disposing)
    {
        if (disposing && components != null)
        {
            components.Dispose();
        }
        base.Dispose(disposing);
    }

    #region Code

    /// <summary>
    /// Release the lists and close form.
    /// </summary>
    private void CancelAndClose()
    {
        keyControlActions.Dispose();
        keyControl.Dispose();
        LinksCollection.Clear();

        GC.Collect();

        this.Close();
    }

    #endregion

    private void InitializeComponent()
    {
        this.keyControl = new KListControl();
        this.keyControlActions = new KListControl();

        this.mhdHeader = new ManilaHeader();
        this.mnuMain = new MainMenu();

        this.mnuOptions = new MenuItem();
        this.mnuOptionsOk = new MenuItem();
        this.mnuOptionsCancel = new MenuItem();

        this.mnuActions = new MenuItem();

        this.panelUpdate = new Panel();
        this.SuspendLayout();

        //
        // ControlTree
        //
        this.keyControl.Dock = DockStyle.Fill;
        this.keyControl.Location = new Point(0, 48);
        this.keyControl.Name = "ControlTree";
        this.keyControl.Size = new Size(480, 327);
        this.keyControl.TabIndex = 2;
        //
        // mhdHeader
        //
        this.mhdHeader.Dock = DockStyle.Top;
        this.mhdHeader.Location = new Point(0, 0);
        this.mhdHeader.Name = "mhdHeader";
        this.mhdHeader.Size = new Size(480, 48);
        //
        // mnuMain
        //
        this.mnuMain.MenuItems.Add(this.mnuOptions);
        this.mnuMain.MenuItems.Add(this.mnuActions);
        //
        // mnuOptions
        //
        this.mnuOptions.MenuItems.Add(this.mnuOptionsOk);
        this.mnuOptions.MenuItems.Add(this.mnuOptionsCancel);
        this.mnuOptions.Text = "Menu";
        //
        // mnuOptionsOk
        //
        this.mnuOptionsOk.Text = "OK";
        this.mnuOptionsOk.Click += delegate(Object sender, EventArgs e)
        {
            PropertyBindingHelper.PersistItems(LinksCollection);
            CancelAndClose();
        };
        //
        // mnuOptionsCancel
        //
        this.mnuOptionsCancel.Text = "Cancel";
        this.mnuOptionsCancel.Click += delegate(Object sender, EventArgs e)
        {
            State.Settings = originalSettings;
            CancelAndClose();
        };
        //
        // mnuActions
        //
        this.mnuActions.Text = "&Actions";
        this.mnuActions.Click += delegate(Object sender, EventArgs e)
        {
            PropertyBindingHelper.PersistItems(LinksCollection);
            FillActionsList();
        };
        // 
        // keyControlActions
        // 
        this.keyControlActions.Dock = DockStyle.Bottom;
        this.keyControlActions.Location = new Point(0, 390);
        this.keyControlActions.Name = "keyControlActions";
        this.keyControlActions.Size = new Size(480, 146);
        this.keyControlActions.TabIndex = 5;
        //
        // panelUpdate
        //
        this.panelUpdate.BackColor = Color.DimGray;
        this.panelUpdate.Dock = DockStyle.Bottom;
        this.panelUpdate.Location = new Point(0, 375);
        this.panelUpdate.Name = "panelUpdate";
        this.panelUpdate.Size = new Size(480, 15);
        // 
        // TaskListForm2
        // 
        this.AutoScaleDimensions = new SizeF(192F, 192F);
        this.AutoScaleMode = AutoScaleMode.Dpi;
        this.AutoScroll = true;
        this.BackColor = Color.DimGray;
        this.ClientSize = new Size(480, 536);
        this.ControlBox = false;
        this.Controls.Add(this.keyControl);
        this.Controls.Add(this.panelUpdate);
        this.Controls.Add(this.mhdHeader);
        this.Controls.Add(this.keyControlActions);
        this.Location = new Point(0, 52);
        this.Menu = this.mnuMain;
        this.Name = StringTable.GetString(843170339);
        this.Load += new EventHandler(this.OnFormLoad);
        this.ResumeLayout(false);
    }

    private void FillActionsList()
    {
        this.keyControlActions.Clear();

        this.keyControlActions.BackColor = Color.LightGray;
        // Row indexes restart at zero: with three tasks of which one is hidden, the two shown get
        // 0 and 1 and the empty header gets 2.
        nodesVisibleActions = 0;

        foreach (Task task in State.Tasks)
        {
            if (TaskQueries.IsHidden(task, false) == true)
            {
                continue;
            }

            ListItemFactory.AddTaskItem(task, this.keyControlActions, nodesVisibleActions++, false);
        }

        // create empty node
        ListItemFactory.AddHeaderItem(String.Empty, this.keyControlActions, nodesVisibleActions);
    }

    /// <summary>
    /// Fills the settings list and the actions list when the form loads.
    /// </summary>
    /// <remarks>
    /// Clone Settings, populate GUI and Link GUI and Settings (adding Settings and GUI in an object list).
    /// </remarks>
    private void OnFormLoad(object sender, EventArgs e)
    {
        // The snapshot is taken before any row is bound, so it holds the values as they were when
        // the form opened.
        originalSettings = State.Settings.DeepClone();
        this.keyControl.Clear();

        this.keyControl.BackColor = Color.LightGray;
        nodesVisibleMain = 0;

        foreach (String category in State.SettingsTree.entriesByCategory.Keys)
        {
            // The first pass only checks for a match, so a category gets a separator only when at
            // least one of its nodes will be listed.
            bool hasMatch = false;
            foreach (SettingNode node in State.SettingsTree.entriesByCategory[category])
            {
                if (node.Name == StringTable.GetString(843170376))
                {
                    hasMatch = true;
                    break;
                }
            }
            if (hasMatch)
            {
                String tmpCategory = new String(category.ToCharArray());
                PropertyBindingHelper.AddSeparator(tmpCategory, nodesVisibleMain++, this.keyControl);

                foreach (SettingNode node in State.SettingsTree.entriesByCategory[category])
                {
                    if (node.Name == StringTable.GetString(843170376))
                    {
                        PropertyBindingHelper.AddItem(node, nodesVisibleMain++, this.keyControl, this.LinksCollection);
                    }
                }
            }
        }

        // create empty node
        ListItemFactory.AddHeaderItem(String.Empty, this.keyControl, nodesVisibleMain);
        FillActionsList();
    }
}
