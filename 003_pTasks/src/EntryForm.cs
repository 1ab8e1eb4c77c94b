/*
 * A full-screen note editor that starts with the given text and reports the edit through the
 * static ResultText. OK copies the text box into it, while Cancel leaves the initial text there.
 * The on-screen keyboard opens when the text box gains focus and closes when it loses focus. A
 * bottom spacer panel takes the keyboard's height, so the text stays above it.
 */
using System.Windows.Forms;
using ValtaTia.ManilaDotNetSDK;
using Microsoft.WindowsCE.Forms;

public sealed class EntryForm : Form
{
    // Metodi
    public EntryForm(string text)
    {
        this.InitializeComponent();
        UiTranslator.TranslateControl(this.header);
        this.header.Text = pTasks.State.GuiText.NotesTitleText;
        ExtraControlsHelper.InitExtraControl(this.textBox);
        this.textBox.Text = ResultText = text;
    }


    protected override void Dispose(bool disposing)
    {
        if (disposing && (this.components != null))
        {
            this.components.Dispose();
        }
        base.Dispose(disposing);
    }

    // Campi
    private System.ComponentModel.IContainer components;
    private MainMenu menu;
    private void InitializeComponent()
    {
        this.components = new System.ComponentModel.Container();
        this.menu = new System.Windows.Forms.MainMenu();
        this.menuItemOK = new System.Windows.Forms.MenuItem();
        this.menuItemCancel = new System.Windows.Forms.MenuItem();
        this.header = new ValtaTia.ManilaDotNetSDK.ManilaHeader();
        this.keyboardSpacer = new System.Windows.Forms.Panel();
        this.inputPanel = new Microsoft.WindowsCE.Forms.InputPanel(this.components);
        this.textBox = new System.Windows.Forms.TextBox();
        this.dummyTextBox = new System.Windows.Forms.TextBox();

        this.SuspendLayout();

        this.menu.MenuItems.Add(this.menuItemOK);
        this.menu.MenuItems.Add(this.menuItemCancel);

        this.menuItemOK.Text = StringTable.GetString(843170568);
        this.menuItemOK.Click += new System.EventHandler((x, a) =>
        {
            this.dummyTextBox.Focus();
            this.inputPanel.Enabled = false;
            ResultText = textBox.Text;
            this.Close();
        });

        this.menuItemCancel.Text = StringTable.GetString(843170561);
        this.menuItemCancel.Click += new System.EventHandler(this.CancelClick);

        this.header.Dock = System.Windows.Forms.DockStyle.Top;
        this.header.Location = new System.Drawing.Point(0, 0);
        this.header.Name = StringTable.GetString(843170627);
        this.header.Size = new System.Drawing.Size(480, 58);

        this.keyboardSpacer.Dock = System.Windows.Forms.DockStyle.Bottom;
        this.keyboardSpacer.Location = new System.Drawing.Point(0, 472);
        this.keyboardSpacer.Name = StringTable.GetString(843173076);
        this.keyboardSpacer.Size = new System.Drawing.Size(480, 64);
        this.keyboardSpacer.Visible = false;

        // input
        this.inputPanel.Enabled = true;
        this.inputPanel.EnabledChanged += new System.EventHandler((x, y) =>
        {
            UpdateKeyboardSpacer();
        });

        // textBox
        this.textBox.BackColor = System.Drawing.Color.WhiteSmoke;
        this.textBox.Dock = System.Windows.Forms.DockStyle.Fill;
        this.textBox.Location = new System.Drawing.Point(0, 58);
        this.textBox.Multiline = true;
        this.textBox.Name = StringTable.GetString(843172462);
        this.textBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
        this.textBox.Size = new System.Drawing.Size(480, 414);
        this.textBox.TabIndex = 2;
        this.textBox.GotFocus += new System.EventHandler(this.TextBoxGotFocus);
        this.textBox.LostFocus += new System.EventHandler((x, y) =>
        {
            inputPanel.Enabled = false;
        });

        // dummyTextBox
        this.dummyTextBox.Location = new System.Drawing.Point(366, 5);
        this.dummyTextBox.Name = StringTable.GetString(843170749);
        this.dummyTextBox.Size = new System.Drawing.Size(91, 41);
        this.dummyTextBox.TabIndex = 0;

        // Alert
        base.AutoScaleDimensions = new System.Drawing.SizeF(192F, 192F);
        base.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
        this.AutoScroll = true;
        base.ClientSize = new System.Drawing.Size(480, 536);
        base.ControlBox = false;
        base.Controls.Add(this.textBox);
        base.Controls.Add(this.keyboardSpacer);
        base.Controls.Add(this.header);
        base.Controls.Add(this.dummyTextBox);
        base.Location = new System.Drawing.Point(0, 52);
        base.Menu = this.menu;
        base.Name = StringTable.GetString(843173097);
        this.ResumeLayout(false);
    }

    private MenuItem menuItemCancel;

    private MenuItem menuItemOK;

    private ValtaTia.ManilaDotNetSDK.ManilaHeader header;

    private Panel keyboardSpacer;

    private Microsoft.WindowsCE.Forms.InputPanel inputPanel;

    private TextBox textBox;

    private TextBox dummyTextBox;

    public static string ResultText;

    private void UpdateKeyboardSpacer()
    {
        base.SuspendLayout();
        this.keyboardSpacer.Visible = this.inputPanel.Enabled;
        this.keyboardSpacer.Height = this.inputPanel.Bounds.Height;
        base.ResumeLayout();
    }

    private void TextBoxGotFocus(object sender, System.EventArgs e)
    {
        this.inputPanel.Enabled = true;
    }

    private void CancelClick(object sender, System.EventArgs e)
    {
        // Moving focus away first fires the text box's LostFocus handler, so the keyboard closes
        // before the form does.
        this.dummyTextBox.Focus();
        this.inputPanel.Enabled = false;
        base.Close();
    }
}
