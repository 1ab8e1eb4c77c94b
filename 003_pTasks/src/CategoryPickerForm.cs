/*
 * Shows the categories from TaskQueries.CollectCategories as a sorted list of check boxes, ticked
 * where the list passed in already holds them. Done rebuilds selectedCategories from the ticked
 * boxes. The empty category appears under the uncategorised caption and is turned back into an
 * empty string on the way out. Cancel and Done both end in CloseForm, which tears down the list
 * and its item collection.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ValtaTia.ManilaDotNetSDK;
using pTasks;

public sealed class CategoryPickerForm : Form
{
    private System.ComponentModel.IContainer components;
    private MainMenu mainMenu1;
    private MenuItem doneMenuItem;
    private MenuItem cancelMenuItem;
    private OpenFileDialog openFileDialog1;
    private KListControl kListControl1;
    private ManilaHeader headerPanel;

    /// <summary>
    /// Running row index for the list control: each new check box takes the next row, and the
    /// trailing blank item goes after the last one.
    /// </summary>
    private int rowIndex;

    public List<string> selectedCategories;

    public List<ManilaPanelCheckBoxItem> checkBoxItems = new List<ManilaPanelCheckBoxItem>();

    public CategoryPickerForm(List<string> updatableList, string formTitle)
    {
        selectedCategories = updatableList;

        InitializeComponent();

        headerPanel.Text = formTitle;
        UiTranslator.TranslateForm(this);
        TopMost = true;
        kListControl1.BackColor = System.Drawing.Color.LightGray;

        List<string> sortedCategories = TaskQueries.CollectCategories(State.Settings.IgnoreCompleteCategories);
        sortedCategories.Sort();

        // The empty category is shown under the uncategorised caption, so CreateCheckbox's own
        // lookup by caption cannot match it. Its tick is set afterwards from whether the incoming
        // list holds the empty string.
        foreach (string category in sortedCategories)
            if (category == string.Empty)
                CreateCheckbox(State.GuiText.UncategorisedText).Checked = updatableList.Contains(category);
            else
                CreateCheckbox(category);

        ListItemFactory.AddHeaderItem(string.Empty, kListControl1, rowIndex);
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
        openFileDialog1 = new OpenFileDialog();
        kListControl1 = new KListControl();
        headerPanel = new ManilaHeader();
        SuspendLayout();

        mainMenu1.MenuItems.Add(doneMenuItem);
        mainMenu1.MenuItems.Add(cancelMenuItem);

        doneMenuItem.Text = StringTable.GetString(843170568);
        doneMenuItem.Click += new EventHandler(donemenuitem_Click);

        cancelMenuItem.Text = StringTable.GetString(843170561);
        cancelMenuItem.Click += delegate { CloseForm(); };

        openFileDialog1.FileName = StringTable.GetString(843170582);

        kListControl1.Dock = DockStyle.Fill;
        kListControl1.Location = new Point(0, 81);
        kListControl1.Name = StringTable.GetString(843170620);
        kListControl1.Size = new Size(480, 455);
        kListControl1.TabIndex = 0;
        kListControl1.Tag = StringTable.GetString(843170632);

        headerPanel.Dock = DockStyle.Top;
        headerPanel.Location = new Point(0, 0);
        headerPanel.Name = StringTable.GetString(843170627);
        headerPanel.Size = new Size(480, 81);

        AutoScaleDimensions = new SizeF(192F, 192F);
        AutoScaleMode = AutoScaleMode.Dpi;
        AutoScroll = true;
        ClientSize = new Size(480, 536);
        ControlBox = false;
        Controls.Add(kListControl1);
        Controls.Add(headerPanel);
        Location = new Point(0, 52);
        Menu = mainMenu1;
        Name = StringTable.GetString(843170923);
        ResumeLayout(false);
    }

    private ManilaPanelCheckBoxItem CreateCheckbox(string text)
    {
        ManilaPanelCheckBoxItem i = new ManilaPanelCheckBoxItem();
        i.YIndex = rowIndex++;
        kListControl1.AddItem(i);
        i.ShowSeparator = true;
        i.SeparatorColor = System.Drawing.Color.White;
        i.MainText = text;
        i.SecondaryText = string.Empty;
        if (selectedCategories.Contains(text))
            i.Checked = true;
        checkBoxItems.Add(i);
        return i;
    }

    private void donemenuitem_Click(object sender, EventArgs e)
    {
        // A new list replaces the field instead of editing the caller's list, so callers read the
        // result from selectedCategories after the form closes. On Cancel the field keeps the
        // constructor's list.
        selectedCategories = new List<string>();

        foreach (ManilaPanelCheckBoxItem item in checkBoxItems)
            if (item.Checked)
                if (item.MainText == State.GuiText.UncategorisedText)
                    selectedCategories.Add(string.Empty);
                else
                    selectedCategories.Add(item.MainText);

        // Runs after the result is built, because CloseForm clears checkBoxItems.
        CloseForm();
    }

    private void CloseForm()
    {
        kListControl1.Dispose();
        checkBoxItems.Clear();

        GC.Collect();
        Close();
    }
}
