/*
 * Shows the existing task categories as a list in which one item can be checked, plus a search box
 * whose text overrides any checked item. The constructor seeds the static SelectedCategory with
 * the preselected value and fills the list from TaskQueries.CollectCategories, sorted, with empty
 * names skipped. Any non-empty typing unchecks every item. Accept stores the typed text or the
 * checked item's text and sets categoryChosen, while cancel leaves SelectedCategory as seeded.
 * Both paths end in CategoryCleaner, which closes the keyboard, unhooks handlers, disposes the
 * list and search box and closes the form.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using ValtaTia.ManilaDotNetSDK;
using System.Collections.Generic;
using Microsoft.WindowsCE.Forms;
using pTasks;


public sealed partial class CategoryPickerForm3 : Form
{
    /// <summary>
    /// Static, so callers can still read the result after the form is closed and disposed.
    /// </summary>
    public static string SelectedCategory;
    public List<ExclusiveCheckItem> categoryItems;
    /// <summary>
    /// Running count used as each item's YIndex, then as the index of the blank header item added
    /// after the last category.
    /// </summary>
    private int CategoryIndex;
    public string filterText;
    /// <summary>
    /// Only the accept path sets this, so it stays false after cancel.
    /// </summary>
    public bool categoryChosen;

    private System.ComponentModel.IContainer components;
    private MainMenu mainMenu1;
    private MenuItem menuItem1;
    private MenuItem menuItem2;
    private OpenFileDialog openFileDialog1;
    private KListControl Mainlist;
    private ManilaHeader MainHeader;
    private Panel Panel1;
    private Label Label3;
    private Label Label4;
    public ManilaNewTextBox searchBox;
    private InputPanel inputPanel;
    private TextBox focusSinkBox;

    public CategoryPickerForm3(string preSelectedCategory)
    {
        SelectedCategory = preSelectedCategory;
        InitializeComponent();
        MainHeader.Text = State.GuiText.CategoryText;

        // LOCALIZ
        UiTranslator.TranslateForm(this);

        // SET DEFAULTS
        categoryItems = new List<ExclusiveCheckItem>();
        Mainlist.BackColor = Color.LightGray;

        searchBox.TextChanged += new ManilaNewTextBox.TextChangedEventHandler(searchBox_TextChanged);
        searchBox.TextBox1.GotFocus += new EventHandler(TextBox1_GotFocus);

        // ADD ALL CATEGORIES EXISTING
        List<string> sl = TaskQueries.CollectCategories(State.Settings.IgnoreCompleteCategories);
        // Sorted before adding, so YIndex follows the sorted order.
        sl.Sort();
        foreach (string s in sl)
        {
            // A task without a category yields an empty string, which gets no list entry.
            if (s == string.Empty)
            {
                continue;
            }
            AddItemToList(s);
        }
        // After three categories CategoryIndex is 3, so the blank header sits at index 3, below
        // them.
        ListItemFactory.AddHeaderItem(string.Empty, Mainlist, CategoryIndex);
    }

    void TextBox1_GotFocus(object sender, EventArgs e)
    {
        inputPanel.Enabled = true;
    }

    void searchBox_TextChanged(object sender, EventArgs e)
    {
        filterText = searchBox.Text;
        // Clearing the checks makes typed text the only source of the choice; erasing the text
        // does not restore them.
        if (filterText != string.Empty)
        {
            foreach (ExclusiveCheckItem m in categoryItems)
            {
                m.Checked = false;
            }
        }
    }

    private void AddItemToList(string s)
    {
        // ADD AN OWNER CONTROL
        ExclusiveCheckItem m = new ExclusiveCheckItem();
        // Post-increment, so the first item gets index 0.
        m.YIndex = CategoryIndex++;
        Mainlist.AddItem(m);
        m.ShowSeparator = true;
        m.SeparatorColor = Color.White;
        m.MainText = s;
        m.SecondaryText = string.Empty;
        // Exact, case-sensitive match against the preselected value checks at most the matching
        // item.
        if (s == SelectedCategory)
        {
            m.Checked = true;
        }
        categoryItems.Add(m);
        m.LinkedTextBox = searchBox;
        // Every item is given the same list reference as its group.
        m.GroupItems = categoryItems;
    }

    private void menuItem2_Click(object sender, EventArgs e)
    {
        CategoryCleaner();
    }

    private void CategoryCleaner()
    {
        // Focus moves to the hidden focusSinkBox and the input panel is closed before controls are
        // disposed, so the keyboard is not left up over a closing form.
        focusSinkBox.Focus();
        inputPanel.Enabled = false;
        // Pumps pending messages so the focus change and keyboard close are handled while the
        // controls still exist.
        Application.DoEvents();

        // Handlers are detached before disposal so events from the box being torn down do not
        // reach this form.
        searchBox.TextChanged -= new ManilaNewTextBox.TextChangedEventHandler(searchBox_TextChanged);
        searchBox.TextBox1.GotFocus -= new EventHandler(TextBox1_GotFocus);
        searchBox.TextBox1.Dispose();

        Mainlist.Dispose();

        searchBox.Dispose();

        categoryItems.Clear();

        GC.Collect();

        Close();
    }

    private void inputPanel_EnabledChanged(object sender, EventArgs e)
    {
        // When the keyboard closes, focus is parked on the hidden box instead of staying in the
        // search box.
        if (inputPanel.Enabled == false)
        {
            focusSinkBox.Focus();
        }
    }

    private void focusSinkBox_GotFocus(object sender, EventArgs e)
    {
        // Any focus on the hidden box closes the keyboard, pairing with the handler above.
        inputPanel.Enabled = false;
    }

    private void menuItem1_Click(object sender, EventArgs e)
    {
        categoryChosen = true;
        // Typed text wins over a checked item.
        if (!string.IsNullOrEmpty(filterText))
        {
            SelectedCategory = filterText;
        }
        else
        {
            bool found = false;
            // The first checked item in list order is taken.
            foreach (ExclusiveCheckItem m in categoryItems)
            {
                if (m.Checked == true)
                {
                    SelectedCategory = m.MainText;
                    found = true;
                    break;
                }
            }
            if (!found)
            {
                // No text and nothing checked yields an empty string as the chosen category.
                SelectedCategory = string.Empty;
            }
        }
        CategoryCleaner();
    }

    protected override void Dispose(bool disposing)
    {
        if (disposing && components != null)
        {
            components.Dispose();
        }
        base.Dispose(disposing);
    }

    private void InitializeComponent()
    {
        components = new System.ComponentModel.Container();
        mainMenu1 = new MainMenu();
        menuItem1 = new MenuItem();
        menuItem2 = new MenuItem();
        openFileDialog1 = new OpenFileDialog();
        Mainlist = new KListControl();
        MainHeader = new ManilaHeader();
        Panel1 = new Panel();
        searchBox = new ManilaNewTextBox();
        Label3 = new Label();
        Label4 = new Label();
        focusSinkBox = new TextBox();
        inputPanel = new InputPanel(components);
        Panel1.SuspendLayout();
        SuspendLayout();

        mainMenu1.MenuItems.Add(menuItem1);
        mainMenu1.MenuItems.Add(menuItem2);

        menuItem1.Text = AcceptMenuText;
        menuItem1.Click += new EventHandler(menuItem1_Click);

        menuItem2.Text = CancelMenuText;
        menuItem2.Click += new EventHandler(menuItem2_Click);

        openFileDialog1.FileName = "openFileDialog1";

        Mainlist.Dock = DockStyle.Fill;
        Mainlist.Location = new Point(0, 191);
        Mainlist.Name = "Mainlist";
        Mainlist.Size = new Size(480, 345);
        Mainlist.TabIndex = 0;
        Mainlist.Tag = UiTranslator.DoNotTranslate;

        MainHeader.Dock = DockStyle.Top;
        MainHeader.Location = new Point(0, 0);
        MainHeader.Name = "MainHeader";
        MainHeader.Size = new Size(480, 81);

        Panel1.BackColor = Color.Gainsboro;
        Panel1.Controls.Add(searchBox);
        Panel1.Controls.Add(Label3);
        Panel1.Controls.Add(Label4);
        Panel1.Dock = DockStyle.Top;
        Panel1.Location = new Point(0, 81);
        Panel1.Name = "Panel1";
        Panel1.Size = new Size(480, 110);

        searchBox.Dock = DockStyle.Fill;
        searchBox.Location = new Point(0, 30);
        searchBox.Name = "searchBox";
        searchBox.Size = new Size(480, 50);
        searchBox.TabIndex = 3;
        searchBox.Tag = UiTranslator.DoNotTranslate;

        Label3.BackColor = Color.DarkGray;
        Label3.Dock = DockStyle.Bottom;
        Label3.Location = new Point(0, 80);
        Label3.Name = "Label3";
        Label3.Size = new Size(480, 30);
        Label3.Text = BottomLabelText;

        Label4.BackColor = Color.DarkGray;
        Label4.Dock = DockStyle.Top;
        Label4.Location = new Point(0, 0);
        Label4.Name = "Label4";
        Label4.Size = new Size(480, 30);
        Label4.Text = TopLabelText;

        focusSinkBox.Location = new Point(252, 305);
        focusSinkBox.Name = "Label5";
        focusSinkBox.Size = new Size(200, 41);
        focusSinkBox.TabIndex = 6;
        focusSinkBox.Tag = UiTranslator.DoNotTranslate;
        focusSinkBox.Visible = false;
        focusSinkBox.GotFocus += new EventHandler(focusSinkBox_GotFocus);

        inputPanel.EnabledChanged += new EventHandler(inputPanel_EnabledChanged);

        AutoScaleDimensions = new SizeF(192f, 192f);
        AutoScaleMode = AutoScaleMode.Dpi;
        AutoScroll = true;
        ClientSize = new Size(480, 536);
        ControlBox = false;
        Controls.Add(focusSinkBox);
        Controls.Add(Mainlist);
        Controls.Add(Panel1);
        Controls.Add(MainHeader);
        Location = new Point(0, 52);
        Menu = mainMenu1;
        Name = "CategoryPickerForm3";
        Panel1.ResumeLayout(false);
        ResumeLayout(false);
    }
}
