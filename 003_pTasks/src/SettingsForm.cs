/*
 * Lists the settings whose node name equals the string-table entry also used for the header title,
 * grouped under one separator per category, and saves them through PropertyBindingHelper on Done.
 * The constructor fills the settings tree, and the Load handler builds the rows and passes
 * listItems along for each one. Done persists that collection before CloseForm clears it; Cancel
 * closes without persisting.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ValtaTia.ManilaDotNetSDK;
using pTasks;

public sealed class SettingsForm : Form
{
    private System.ComponentModel.IContainer components;
    private MainMenu mainMenu1;
    private MenuItem doneMenuItem;
    private MenuItem cancelMenuItem;
    private KListControl kListControl1;
    private ManilaHeader headerPanel;
    private int rowIndex;

    /// <summary>
    /// Handed to PropertyBindingHelper.AddItem for each row and to PersistItems on Done.
    /// </summary>
    public List<ISettingAccessor> listItems = new List<ISettingAccessor>();

    public SettingsForm()
    {
        InitializeComponent();
        headerPanel.Text = StringTable.GetString(843170901);
        UiTranslator.TranslateForm(this);
        // The settings tree is filled before Load reads it in OnFormLoad.
        Settings.PopulateTree();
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

    private void InitializeComponent()
    {
        mainMenu1 = new MainMenu();
        doneMenuItem = new MenuItem();
        cancelMenuItem = new MenuItem();
        kListControl1 = new KListControl();
        headerPanel = new ManilaHeader();
        SuspendLayout();

        mainMenu1.MenuItems.Add(doneMenuItem);
        mainMenu1.MenuItems.Add(cancelMenuItem);

        doneMenuItem.Text = StringTable.GetString(843170568);
        doneMenuItem.Click += new EventHandler(donemenuitem_Click);

        cancelMenuItem.Text = StringTable.GetString(843170561);
        cancelMenuItem.Click += new EventHandler(cancelToolStripMenuItem_Click);

        kListControl1.Dock = DockStyle.Fill;
        kListControl1.Location = new Point(0, 85);
        kListControl1.Name = StringTable.GetString(843170620);
        kListControl1.Size = new Size(480, 451);
        kListControl1.TabIndex = 0;

        headerPanel.Dock = DockStyle.Top;
        headerPanel.Location = new Point(0, 0);
        headerPanel.Name = StringTable.GetString(843170627);
        headerPanel.Size = new Size(480, 85);

        AutoScaleDimensions = new SizeF(192F, 192F);
        AutoScaleMode = AutoScaleMode.Dpi;
        AutoScroll = true;
        ClientSize = new Size(480, 536);
        ControlBox = false;
        Controls.Add(kListControl1);
        Controls.Add(headerPanel);
        Location = new Point(0, 52);
        Menu = mainMenu1;
        Name = StringTable.GetString(843170890);
        Load += new EventHandler(OnFormLoad);
        ResumeLayout(false);
    }

    /// <summary>
    /// Rebuilds the list from scratch. rowIndex is the running row index, starting at 0.
    /// </summary>
    private void OnFormLoad(object sender, EventArgs e)
    {
        kListControl1.Clear();
        kListControl1.BackColor = Color.LightGray;
        rowIndex = 0;
        foreach (string category in State.SettingsTree.entriesByCategory.Keys)
        {
            // The first pass only looks for a matching node, so a category with none gets no
            // separator. For example, a category with two matches takes a separator row and then
            // two item rows.
            bool hasMatch = false;
            foreach (SettingNode node in State.SettingsTree.entriesByCategory[category])
            {
                if (node.Name == StringTable.GetString(843170901))
                {
                    hasMatch = true;
                    break;
                }
            }

            if (hasMatch) { PropertyBindingHelper.AddSeparator(category, rowIndex++, kListControl1); }

            foreach (SettingNode node in State.SettingsTree.entriesByCategory[category])
            {
                if (node.Name == StringTable.GetString(843170901))
                {
                    PropertyBindingHelper.AddItem(node, rowIndex++, kListControl1, listItems);
                }
            }
        }
        ListItemFactory.AddHeaderItem(string.Empty, kListControl1, rowIndex);
    }

    private void cancelToolStripMenuItem_Click(object sender, EventArgs e)
    {
        CloseForm();
    }

    private void donemenuitem_Click(object sender, EventArgs e)
    {
        // Persisting must come before CloseForm, which clears listItems.
        PropertyBindingHelper.PersistItems(listItems);
        CloseForm();
    }

    private void CloseForm()
    {
        kListControl1.Dispose();
        listItems.Clear();

        GC.Collect();
        Close();
    }
}
