using System;
using System.Drawing;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using ValtaTia.ManilaDotNetSDK;
using Microsoft.WindowsMobile.PocketOutlook;
using pTasks;

/// <summary>
/// Class that shows the task dialog on the screen
/// </summary>
public sealed class TaskEditorForm : Form
{
    #region constructors

    /// <summary>
    /// Constructor, a new Task is created
    /// </summary>
    public TaskEditorForm()
    {
        // The rest of this constructor assigns pickers and check boxes, whose change handlers do
        // nothing until the guard flags are set at the end.
        InitializeForm();
        ManilaHeader1.Text = State.GuiText.ENTER_TASK;
        UiTranslator.TranslateForm(this);
        ManilaButton2.Text = State.GuiText.MediumImportanceText;
        // IsDateComboPopulated is still false here, so setting the due picker to EmptyDate below
        // does not fire the 9 am alarm sync in dpDueDate_ValueChanged.
        dpStartDate.Enabled = CheckBoxAlarmOn.Checked
            = CheckBoxAlarmOn.Enabled = dpDueDate.Enabled
                                     = CheckBoxSetDue.Checked = false;
        //All the date dialogs were not initialized with a date that is out of range of Poutlook
        dpStartDate.Value = dpDueDate.Value = dpAlarmTime.Value = dpAlarmDate.Value = State.EmptyDate;

        // IsNewTask is true only in this constructor, which makes Save create and add a new
        // Task. The edit constructor leaves it false, so Save updates ThisTask instead. The guard
        // flags are raised last so that user changes from now on reach the handlers.
        IsNewTask = IsCheckBoxPopulating = IsDateComboPopulated = true;
        //A new task starts without categories
        SetCategories(string.Empty);
    }

    /// <summary>
    /// Constructor, an existing task is edited
    /// </summary>
    /// <param name="id"></param>
    public TaskEditorForm(ItemId id)
    {
        // Both guard flags are still false while the task values are loaded, so the date and check
        // box handlers ignore those assignments.
        InitializeForm();
        ManilaHeader1.Text = State.GuiText.EDIT_TASK;
        UiTranslator.TranslateForm(this);

        //Find the selected record and store it in a local variable for later use.
        foreach (Task t in State.Tasks)
        {
            // The match is made on ItemId. If more than one task matches, the last one wins.
            if (t.ItemId == id)
            {
                ThisTask = t;
            }
        }

        //Copy the task values into the form
        LoadTaskValuesToForm();

        //Show the dates panel when the task has a start or due date
        if (ThisTask.StartDate != State.EmptyDate
            | ThisTask.DueDate != State.EmptyDate)
        {
            // The label's back color is the only record of whether the dates section is on.
            // DarkGray means shown, and ShowDatesPanel reads it back through BoolFromColor.
            linkLabelDates.BackColor = ColorFromBool(true);
            ShowDatesPanel();
        }
        // IsDateComboPopulated was already raised inside LoadTaskValuesToForm. Check box handlers
        // start reacting only from here on.
        IsCheckBoxPopulating = true;
    }

    /// <summary>
    /// Release the components of the form
    /// </summary>
    /// <param name="disposing"></param>
    protected override void Dispose(bool disposing)
    {
        if (disposing && (components != null))
        {
            components.Dispose();
        }
        base.Dispose(disposing);
    }

    #endregion

    #region Methods

    /// <summary>
    ///  this method prepares the main windows and adds any objects that
    /// are intended to be on the main panel
    /// </summary>
    private void InitializeComponent()
    {
        components = new System.ComponentModel.Container();
        ManilaHeader1 = new ManilaHeader();
        CheckBoxComplete = new ManilaCheckBox();
        Label2 = new System.Windows.Forms.Label();
        ManilaNewTextBox1 = new ManilaNewTextBox();
        InputPanel1 = new Microsoft.WindowsCE.Forms.InputPanel(components);
        Panel1 = new System.Windows.Forms.Panel();
        TextBox9 = new System.Windows.Forms.TextBox();
        ManilaButton2 = new ValtaTia.ManilaDotNetSDK.ManilaButton();
        ManilaButton3 = new ValtaTia.ManilaDotNetSDK.ManilaButton();
        ManilaButton4 = new ValtaTia.ManilaDotNetSDK.ManilaButton();
        Splitter1 = new System.Windows.Forms.Splitter();
        linkLabelDates = new LinkLabel();
        linkLabelLogMeeting = new System.Windows.Forms.LinkLabel();
        linkLabelAlarm = new LinkLabel();
        TextBox1 = new System.Windows.Forms.TextBox();
        dpAlarmDate = new DateTimePicker();
        dpStartDate = new DateTimePicker();
        dpAlarmTime = new DateTimePicker();
        dpDueDate = new DateTimePicker();
        Label1 = new System.Windows.Forms.Label();
        Label3 = new System.Windows.Forms.Label();
        PanelAlarms = new Panel();
        CheckBoxSetDue = new ManilaCheckBox();
        CheckBoxAlarmOn = new ManilaCheckBox();
        lblAlarmDate = new Label();
        PanelDates = new Panel();
        lblDueDate = new Label();
        PanelShowDates = new Panel();
        Panel5 = new System.Windows.Forms.Panel();
        ManilaButton1 = new System.Windows.Forms.Button();
        ManilaButton5 = new System.Windows.Forms.Button();
        ManilaButton6 = new System.Windows.Forms.Button();
        ContextMenu1 = new System.Windows.Forms.ContextMenu();
        MenuItem1 = new System.Windows.Forms.MenuItem();
        MenuItem2 = new System.Windows.Forms.MenuItem();
        input2 = new Microsoft.WindowsCE.Forms.InputPanel(components);
        Panel1.SuspendLayout();
        PanelAlarms.SuspendLayout();
        PanelDates.SuspendLayout();
        Panel5.SuspendLayout();
        SuspendLayout();
        // 
        // ManilaHeader1
        // 
        ManilaHeader1.Dock = System.Windows.Forms.DockStyle.Top;
        ManilaHeader1.Location = new System.Drawing.Point(3, 0);
        ManilaHeader1.Name = "ManilaHeader1";
        ManilaHeader1.Size = new System.Drawing.Size(477, 47);
        // 
        // CheckBoxComplete
        // 
        this.CheckBoxComplete.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right));
        this.CheckBoxComplete.Location = new System.Drawing.Point(435, 58);
        this.CheckBoxComplete.Name = "CheckBoxComplete";
        this.CheckBoxComplete.Size = new System.Drawing.Size(42, 32);
        this.CheckBoxComplete.TabIndex = 2;
        this.CheckBoxComplete.Tag = "";
        this.CheckBoxComplete.Text = StringTable.GetString(843172704);
        // 
        // Label2
        // 
        this.Label2.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
        this.Label2.Location = new System.Drawing.Point(7, 60);
        this.Label2.Name = "Label2";
        this.Label2.Size = new System.Drawing.Size(82, 30);
        this.Label2.Text = StringTable.GetString(843172750);
        // 
        // ManilaNewTextBox1
        // 
        this.ManilaNewTextBox1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                    | System.Windows.Forms.AnchorStyles.Right));
        this.ManilaNewTextBox1.Location = new System.Drawing.Point(92, 53);
        this.ManilaNewTextBox1.Name = "ManilaNewTextBox1";
        this.ManilaNewTextBox1.Size = new System.Drawing.Size(337, 45);
        this.ManilaNewTextBox1.TabIndex = 0;
        // 
        // InputPanel1
        // 
        InputPanel1.Enabled = true;
        InputPanel1.EnabledChanged += delegate
        {
            if (ManilaNewTextBox1.TextBox1.Focused)
            {
                //keep the input panel open while the subject has the focus
                InputPanel1.Enabled = true;
            }
        };
        // 
        // Panel1
        // 
        this.Panel1.AutoScroll = true;
        this.Panel1.BackColor = System.Drawing.Color.LightGray;
        this.Panel1.Controls.Add(ManilaHeader1);
        this.Panel1.Controls.Add(TextBox9);
        this.Panel1.Controls.Add(ManilaButton2);
        this.Panel1.Controls.Add(ManilaButton3);
        this.Panel1.Controls.Add(ManilaButton4);
        this.Panel1.Controls.Add(ManilaNewTextBox1);
        this.Panel1.Controls.Add(Splitter1);
        this.Panel1.Controls.Add(CheckBoxComplete);
        this.Panel1.Controls.Add(linkLabelDates);
        this.Panel1.Controls.Add(linkLabelLogMeeting);
        this.Panel1.Controls.Add(linkLabelAlarm);
        this.Panel1.Controls.Add(Label2);
        this.Panel1.Dock = System.Windows.Forms.DockStyle.Top;
        this.Panel1.Location = new System.Drawing.Point(0, 0);
        this.Panel1.Name = "Panel1";
        this.Panel1.Size = new System.Drawing.Size(480, 207);
        // 
        // TextBox9
        // 
        this.TextBox9.Location = new System.Drawing.Point(422, 3);
        this.TextBox9.Name = "TextBox9";
        this.TextBox9.Size = new System.Drawing.Size(24, 41);
        this.TextBox9.TabIndex = 0;
        // 
        // ManilaButton2
        // 
        this.ManilaButton2.Location = new System.Drawing.Point(3, 101);
        this.ManilaButton2.Name = "ManilaButton2";
        this.ManilaButton2.Size = new System.Drawing.Size(148, 61);
        this.ManilaButton2.TabIndex = 11;
        this.ManilaButton2.Tag = "";
        this.ManilaButton2.Click += new System.EventHandler(this.ManilaButton2_Click);
        // 
        // ManilaButton3
        // 
        this.ManilaButton3.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                    | System.Windows.Forms.AnchorStyles.Right));
        this.ManilaButton3.Location = new System.Drawing.Point(153, 101);
        this.ManilaButton3.Name = "ManilaButton3";
        this.ManilaButton3.Size = new System.Drawing.Size(175, 61);
        this.ManilaButton3.TabIndex = 11;
        this.ManilaButton3.Tag = "";
        this.ManilaButton3.Click += new System.EventHandler(this.ManilaButton3_Click);
        // 
        // ManilaButton4
        // 
        this.ManilaButton4.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right));
        this.ManilaButton4.Location = new System.Drawing.Point(330, 101);
        this.ManilaButton4.Name = "ManilaButton4";
        this.ManilaButton4.Size = new System.Drawing.Size(148, 61);
        this.ManilaButton4.TabIndex = 20;
        this.ManilaButton4.Text = "Keywords";
        this.ManilaButton4.Click += new System.EventHandler(this.ManilaButton4_Click);
        // 
        // Splitter1
        // 
        this.Splitter1.Location = new System.Drawing.Point(0, 0);
        this.Splitter1.Name = "Splitter1";
        this.Splitter1.Size = new System.Drawing.Size(3, 207);

        // 
        // linkLabelDates
        // 
        this.linkLabelDates.BackColor = System.Drawing.Color.WhiteSmoke;
        this.linkLabelDates.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
        this.linkLabelDates.ForeColor = System.Drawing.Color.Black;
        this.linkLabelDates.Location = new System.Drawing.Point(4, 168);
        this.linkLabelDates.Name = "linkLabelDates";
        this.linkLabelDates.Size = new System.Drawing.Size(157, 32);
        this.linkLabelDates.TabIndex = 22;
        this.linkLabelDates.Text = "Dates";
        this.linkLabelDates.TextAlign = System.Drawing.ContentAlignment.TopCenter;
        this.linkLabelDates.Click += new System.EventHandler(this.LinkLabelDates_Click);
        // 
        // linkLabelLogMeeting
        // 
        this.linkLabelLogMeeting.BackColor = System.Drawing.Color.LightGray;
        this.linkLabelLogMeeting.Enabled = false;
        this.linkLabelLogMeeting.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
        this.linkLabelLogMeeting.ForeColor = System.Drawing.Color.Gray;
        this.linkLabelLogMeeting.Location = new System.Drawing.Point(162, 168);
        this.linkLabelLogMeeting.Name = "linkLabelLogMeeting";
        this.linkLabelLogMeeting.Size = new System.Drawing.Size(157, 32);
        this.linkLabelLogMeeting.TabIndex = 23;
        this.linkLabelLogMeeting.Text = "Log Meeting";
        this.linkLabelLogMeeting.TextAlign = System.Drawing.ContentAlignment.TopCenter;
        // 
        // linkLabelAlarm
        // 
        this.linkLabelAlarm.BackColor = System.Drawing.Color.WhiteSmoke;
        this.linkLabelAlarm.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
        this.linkLabelAlarm.ForeColor = System.Drawing.Color.Black;
        this.linkLabelAlarm.Location = new System.Drawing.Point(320, 168);
        this.linkLabelAlarm.Name = "linkLabelAlarm";
        this.linkLabelAlarm.Size = new System.Drawing.Size(157, 32);
        this.linkLabelAlarm.TabIndex = 24;
        this.linkLabelAlarm.Text = "Alarm";
        this.linkLabelAlarm.TextAlign = System.Drawing.ContentAlignment.TopCenter;
        this.linkLabelAlarm.Click += new System.EventHandler(this.linkLabelAlarm_Click);
        // 
        // TextBox1
        // 
        this.TextBox1.BackColor = System.Drawing.Color.LightGray;
        this.TextBox1.Dock = System.Windows.Forms.DockStyle.Fill;
        this.TextBox1.Location = new System.Drawing.Point(0, 324);
        this.TextBox1.Multiline = true;
        this.TextBox1.Name = "TextBox1";
        this.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
        this.TextBox1.Size = new System.Drawing.Size(480, 211);
        this.TextBox1.TabIndex = 29;
        this.TextBox1.Tag = "";
        this.TextBox1.GotFocus += new System.EventHandler(this.TextBox1_GotFocus);
        // 
        // dpAlarmDate
        // 
        this.dpAlarmDate.CustomFormat = "MM/dd/yyyy hh:mm tt";
        this.dpAlarmDate.Format = System.Windows.Forms.DateTimePickerFormat.Time;
        this.dpAlarmDate.Location = new System.Drawing.Point(288, 2);
        this.dpAlarmDate.Name = "dpAlarmDate";
        this.dpAlarmDate.Size = new System.Drawing.Size(190, 36);
        this.dpAlarmDate.TabIndex = 4;
        this.dpAlarmDate.Tag = "";
        this.dpAlarmDate.Value = new System.DateTime(2009, 12, 8, 0, 0, 0, 0);
        this.dpAlarmDate.Visible = false;
        this.dpAlarmDate.ValueChanged += new System.EventHandler(this.FixAlarmTimeAndDate);
        this.dpAlarmDate.GotFocus += new System.EventHandler(this.OpenInputPanel);
        // 
        // dpStartDate
        // 
        this.dpStartDate.CustomFormat = "";
        this.dpStartDate.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
        this.dpStartDate.Format = System.Windows.Forms.DateTimePickerFormat.Short;
        this.dpStartDate.Location = new System.Drawing.Point(121, 3);
        this.dpStartDate.Name = "dpStartDate";
        this.dpStartDate.Size = new System.Drawing.Size(145, 33);
        this.dpStartDate.TabIndex = 4;
        this.dpStartDate.Tag = "";
        this.dpStartDate.Value = new System.DateTime(2009, 12, 8, 0, 0, 0, 0);
        this.dpStartDate.GotFocus += new System.EventHandler(this.OpenInputPanel);
        // 
        // dpAlarmTime
        // 
        this.dpAlarmTime.CustomFormat = "";
        this.dpAlarmTime.Format = System.Windows.Forms.DateTimePickerFormat.Short;
        this.dpAlarmTime.Location = new System.Drawing.Point(120, 2);
        this.dpAlarmTime.Name = "dpAlarmTime";
        this.dpAlarmTime.Size = new System.Drawing.Size(162, 36);
        this.dpAlarmTime.TabIndex = 4;
        this.dpAlarmTime.Tag = "";
        this.dpAlarmTime.Value = new System.DateTime(2009, 12, 8, 0, 0, 0, 0);
        this.dpAlarmTime.Visible = false;
        this.dpAlarmTime.ValueChanged += new System.EventHandler(this.FixAlarmTimeAndDate);
        this.dpAlarmTime.GotFocus += new System.EventHandler(this.OpenInputPanel);
        // 
        // dpDueDate
        // 
        this.dpDueDate.CustomFormat = "";
        this.dpDueDate.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
        this.dpDueDate.Format = System.Windows.Forms.DateTimePickerFormat.Short;
        this.dpDueDate.Location = new System.Drawing.Point(121, 37);
        this.dpDueDate.Name = "dpDueDate";
        this.dpDueDate.Size = new System.Drawing.Size(145, 33);
        this.dpDueDate.TabIndex = 4;
        this.dpDueDate.Tag = "";
        this.dpDueDate.Value = new System.DateTime(2009, 12, 8, 0, 0, 0, 0);
        this.dpDueDate.ValueChanged += new System.EventHandler(this.dpDueDate_ValueChanged);
        this.dpDueDate.GotFocus += new System.EventHandler(this.OpenInputPanel);
        // 
        // Label1
        // 
        this.Label1.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
        this.Label1.Location = new System.Drawing.Point(4, 39);
        this.Label1.Name = "Label1";
        this.Label1.Size = new System.Drawing.Size(85, 30);
        this.Label1.Text = "Start Date";
        // 
        // Label3
        // 
        this.Label3.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
        this.Label3.Location = new System.Drawing.Point(4, 3);
        this.Label3.Name = "Label3";
        this.Label3.Size = new System.Drawing.Size(119, 30);
        this.Label3.Text = "Due Date";
        // 
        // PanelAlarms
        // 
        this.PanelAlarms.BackColor = System.Drawing.Color.LightGray;
        this.PanelAlarms.Controls.Add(CheckBoxSetDue);
        this.PanelAlarms.Controls.Add(CheckBoxAlarmOn);
        this.PanelAlarms.Controls.Add(dpStartDate);
        this.PanelAlarms.Controls.Add(lblAlarmDate);
        this.PanelAlarms.Controls.Add(Label3);
        this.PanelAlarms.Controls.Add(Label1);
        this.PanelAlarms.Controls.Add(dpDueDate);
        this.PanelAlarms.Dock = System.Windows.Forms.DockStyle.Top;
        this.PanelAlarms.Location = new System.Drawing.Point(0, 207);
        this.PanelAlarms.Name = "PanelAlarms";
        this.PanelAlarms.Size = new System.Drawing.Size(480, 76);
        this.PanelAlarms.Visible = false;
        // 
        // CheckBoxSetDue
        // 
        this.CheckBoxSetDue.Location = new System.Drawing.Point(268, 37);
        this.CheckBoxSetDue.Name = "CheckBoxSetDue";
        this.CheckBoxSetDue.Size = new System.Drawing.Size(35, 32);
        this.CheckBoxSetDue.TabIndex = 8;
        this.CheckBoxSetDue.Tag = "";
        this.CheckBoxSetDue.CheckStateChanged += new ManilaCheckBox.CheckStateChangedEventHandler(CheckBoxSetDue_CheckStateChanged);
        // 
        // CheckBoxAlarmOn
        // 
        this.CheckBoxAlarmOn.Location = new System.Drawing.Point(268, 3);
        this.CheckBoxAlarmOn.Name = "CheckBoxAlarmOn";
        this.CheckBoxAlarmOn.Size = new System.Drawing.Size(35, 32);
        this.CheckBoxAlarmOn.TabIndex = 7;
        this.CheckBoxAlarmOn.Tag = "";
        this.CheckBoxAlarmOn.CheckStateChanged += new ManilaCheckBox.CheckStateChangedEventHandler(CheckBoxAlarmOn_CheckStateChanged);
        // 
        // lblAlarmDate
        // 
        this.lblAlarmDate.Font = new System.Drawing.Font("Tahoma", 6F, System.Drawing.FontStyle.Italic);
        this.lblAlarmDate.ForeColor = System.Drawing.Color.DimGray;
        this.lblAlarmDate.Location = new System.Drawing.Point(320, 10);
        this.lblAlarmDate.Name = "lblAlarmDate";
        this.lblAlarmDate.Size = new System.Drawing.Size(152, 57);
        this.lblAlarmDate.Text = "Set/ Unset Due date ;   Set/ Unset Alarm date";
        this.lblAlarmDate.TextAlign = System.Drawing.ContentAlignment.TopCenter;
        // 
        // PanelDates
        // 
        this.PanelDates.BackColor = System.Drawing.Color.LightGray;
        this.PanelDates.Controls.Add(lblDueDate);
        this.PanelDates.Controls.Add(dpAlarmDate);
        this.PanelDates.Controls.Add(dpAlarmTime);
        this.PanelDates.Dock = System.Windows.Forms.DockStyle.Top;
        this.PanelDates.Location = new System.Drawing.Point(0, 283);
        this.PanelDates.Name = "PanelDates";
        this.PanelDates.Size = new System.Drawing.Size(480, 41);
        this.PanelDates.Visible = false;
        // 
        // lblDueDate
        // 
        this.lblDueDate.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
        this.lblDueDate.Location = new System.Drawing.Point(1, 6);
        this.lblDueDate.Name = "lblDueDate";
        this.lblDueDate.Size = new System.Drawing.Size(117, 30);
        this.lblDueDate.Text = "Alarm Date";
        // 
        // PanelShowDates
        // 
        this.PanelShowDates.BackColor = System.Drawing.Color.LightGray;
        this.PanelShowDates.Dock = System.Windows.Forms.DockStyle.Top;
        this.PanelShowDates.Location = new System.Drawing.Point(0, 324);
        this.PanelShowDates.Name = "PanelShowDates";
        this.PanelShowDates.Size = new System.Drawing.Size(480, 2);
        // 
        // Panel5
        // 
        this.Panel5.BackColor = System.Drawing.Color.Black;
        this.Panel5.Controls.Add(ManilaButton1);
        this.Panel5.Controls.Add(ManilaButton5);
        this.Panel5.Controls.Add(ManilaButton6);
        this.Panel5.Dock = System.Windows.Forms.DockStyle.Bottom;
        this.Panel5.Location = new System.Drawing.Point(0, 535);
        this.Panel5.Name = "Panel5";
        this.Panel5.Size = new System.Drawing.Size(480, 53);
        // 
        // ManilaButton1
        // 
        this.ManilaButton1.BackColor = System.Drawing.Color.Black;
        this.ManilaButton1.Dock = System.Windows.Forms.DockStyle.Fill;
        this.ManilaButton1.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular);
        this.ManilaButton1.ForeColor = System.Drawing.Color.Gainsboro;
        this.ManilaButton1.Location = new System.Drawing.Point(180, 0);
        this.ManilaButton1.Name = "ManilaButton1";
        this.ManilaButton1.Size = new System.Drawing.Size(120, 53);
        this.ManilaButton1.TabIndex = 0;
        this.ManilaButton1.Text = "Sharing";
        this.ManilaButton1.Click += new System.EventHandler(this.ManilaButton1_Click);
        // 
        // ManilaButton6
        // 
        this.ManilaButton6.BackColor = System.Drawing.Color.Black;
        this.ManilaButton6.Dock = System.Windows.Forms.DockStyle.Right;
        this.ManilaButton6.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular);
        this.ManilaButton6.ForeColor = System.Drawing.Color.Gainsboro;
        this.ManilaButton6.Location = new System.Drawing.Point(300, 0);
        this.ManilaButton6.Name = "ManilaButton6";
        this.ManilaButton6.Size = new System.Drawing.Size(180, 53);
        this.ManilaButton6.TabIndex = 0;
        this.ManilaButton6.Text = "Cancel";
        this.ManilaButton6.Click += new System.EventHandler(this.ManilaButton6_Click);
        // 
        // ManilaButton5
        // 
        this.ManilaButton5.BackColor = System.Drawing.Color.Black;
        this.ManilaButton5.Dock = System.Windows.Forms.DockStyle.Left;
        this.ManilaButton5.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular);
        this.ManilaButton5.ForeColor = System.Drawing.Color.Gainsboro;
        this.ManilaButton5.Location = new System.Drawing.Point(0, 0);
        this.ManilaButton5.Name = "ManilaButton5";
        this.ManilaButton5.Size = new System.Drawing.Size(180, 53);
        this.ManilaButton5.TabIndex = 0;
        this.ManilaButton5.Text = "Save";
        this.ManilaButton5.Click += new System.EventHandler(this.ManilaButton5_Click);
        // 
        // ContextMenu1
        // 
        this.ContextMenu1.MenuItems.Add(MenuItem1);
        this.ContextMenu1.MenuItems.Add(MenuItem2);
        // 
        // MenuItem1
        // 
        this.MenuItem1.Text = "Email";
        this.MenuItem1.Click += new System.EventHandler(this.MenuItem1_Click);
        // 
        // MenuItem2
        // 
        this.MenuItem2.Text = "SMS";
        this.MenuItem2.Click += new System.EventHandler(this.MenuItem2_Click);
        // 
        // input2
        // 
        input2.EnabledChanged += delegate
        {
        };
        // 
        // Form1
        // 
        this.AutoScaleDimensions = new System.Drawing.SizeF(192F, 192F);
        this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
        this.AutoScroll = true;
        this.BackColor = System.Drawing.Color.LightGray;
        this.ClientSize = new System.Drawing.Size(480, 588);
        this.ControlBox = false;
        this.Controls.Add(PanelShowDates);
        this.Controls.Add(TextBox1);
        this.Controls.Add(PanelDates);
        this.Controls.Add(PanelAlarms);
        this.Controls.Add(Panel1);
        this.Controls.Add(Panel5);
        this.KeyPreview = true;
        this.Location = new System.Drawing.Point(0, 52);
        this.Name = "Form1";
        Panel1.ResumeLayout(false);
        PanelAlarms.ResumeLayout(false);
        PanelDates.ResumeLayout(false);
        Panel5.ResumeLayout(false);
        this.ResumeLayout(false);

    }

    /// <summary>
    /// Move the focus away from the input fields and close the input panel
    /// </summary>
    public void DismissInputPanel()
    {
        // Focus must leave the subject box before the panel is disabled, because InputPanel1's
        // EnabledChanged handler turns the panel back on while the subject is focused.
        TextBox9.Focus();
        InputPanel1.Enabled = false;
    }

    /// <summary>
    /// All forms initilization is done in this routine.  The layout, the extra
    /// controls and the menu translation go here
    /// </summary>
    public void InitializeForm()
    {
        InitializeComponent();
        ExtraControlsHelper.InitExtraControl(TextBox1);
        UiTranslator.TranslateMenu(ContextMenu1);
        ManilaNewTextBox1.TextBox1.GotFocus += OpenInputPanel;
        dpStartDate.Value = dpStartDate.Value = State.EmptyDate;
    }

    /// <summary>
    /// Open the input panel any time that a control requesting input is changed
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void OpenInputPanel(object sender, EventArgs e)
    {
        InputPanel1.Enabled = true;
    }

    /// <summary>
    /// Close the input panel when the notes get the focus
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void TextBox1_GotFocus(object sender, EventArgs e)
    {
        InputPanel1.Enabled = false;
    }

    /// <summary>
    /// Close the task manager and release the controls that use the input panel.
    /// </summary>
    private void CloseTaskManager()
    {
        //If we don't close these then the input window stays open when it is not needed.
        ManilaButton3.Dispose();
        ManilaNewTextBox1.Dispose();
        InputPanel1.Enabled = false;
        Close();
    }

    /// <summary>
    /// Save the task then close the form
    /// </summary>
    private void Save()
    {
        DismissInputPanel();
        // Lets the focus change and the panel closing be processed before any validation message
        // box appears.
        System.Windows.Forms.Application.DoEvents();
        if (ValidRecord() == false)
        {
            return;
        }
        // True for a new task: a fresh Task is filled and added to State.Tasks. An edited task is
        // written only when a field differs and the user answers Yes. Otherwise the form closes
        // without saving.
        if (IsNewTask)
        {
            ThisTask = new Task();
            TaskSave(ThisTask);
            State.Tasks.Add(ThisTask);
        }
        else if (RecordIsDirty() && IsDirtyRecordConfirmed())
        {
            TaskSave(ThisTask);
            // TaskSave changes only the object in memory. Update writes the edited task back to
            // the store.
            ThisTask.Update();
        }
        CloseTaskManager();
    }

    /// <summary>
    /// Check the required fields and the dates before the record is saved.
    /// </summary>
    /// <returns></returns>
    private bool ValidRecord()
    {
        //Required fields should be tested here.  If a required field is missing or in error, then the 
        //return value should be false.
        bool isRecordValid = false;


        //assume the validation is positive.
        isRecordValid = true;

        // A blank subject makes the record invalid. Both checks still run, so the user can see
        // both messages.
        if (ManilaNewTextBox1.Text == string.Empty)
        {
            MessageBoxes.ShowMessageBox(State.GuiText.Subject, "Task" + State.GuiText.IsMissing,
                State.GuiText.OkButtonText);
            isRecordValid = false;
        }
        // EmptyDate means "no date", so the order check runs only when both dates are set. Only
        // the day parts are compared. For example, start 5 May 18:00 with due 5 May 08:00 passes,
        // while start 6 May with due 5 May fails.
        if (dpDueDate.Value != State.EmptyDate
                   && dpStartDate.Value != State.EmptyDate)
        {
            DateTime warnDate = dpStartDate.Value;
            if (warnDate.Date > dpDueDate.Value.Date)
            {
                MessageBoxes.ShowMessageBox(State.GuiText.DueDateOnTask, "Task" + State.GuiText.HasAnError,
                State.GuiText.OkButtonText);
                isRecordValid = false;
            }
        }
        return isRecordValid;
    }

    /// <summary>
    /// Check to see if the user is sure they want to update the record.
    /// </summary>
    /// <returns></returns>
    private static bool IsDirtyRecordConfirmed()
    {
        ManilaMessageBoxHelper.Result result = MessageBoxes.ShowMessageBox(State.GuiText.SaveTask,
                                    "Task" + State.GuiText.HasChanged,
                                    State.GuiText.YesButtonText,
                                    State.GuiText.NoButtonText);

        // Button1 is the first button, Yes. Any other result counts as No.
        return (result == ManilaMessageBoxHelper.Result.Button1) ? true : false;
    }

    /// <summary>
    /// Convert a bool to a color.  Used when getting the two different values of lable click colors.
    /// </summary>
    /// <param name="colorValue"></param>
    /// <returns></returns>
    private static Color ColorFromBool(bool colorValue)
    {
        return colorValue ? Color.DarkGray : Color.WhiteSmoke;
    }

    /// <summary>
    /// Convert a Color to a bool.  Used to get the state of a lable.
    /// </summary>
    /// <param name="colorValue"></param>
    /// <returns></returns>
    private static bool BoolFromColor(Color colorValue)
    {
        // The link labels' back colors hold the on/off state. Only WhiteSmoke means off, and every
        // other color, not just DarkGray, reads as on.
        if (colorValue == Color.WhiteSmoke)
        {
            return false;
        }
        else
        {
            return true;
        }
    }


    /// <summary>
    /// Populate all fields of the form with the values from the task
    /// </summary>
    private void LoadTaskValuesToForm()
    {
        ManilaNewTextBox1.Text = ThisTask.Subject;
        SetCategories(ThisTask.Categories);
        CheckBoxComplete.Checked = ThisTask.Complete;
        TextBox1.Text = ThisTask.Body;
        // IsDateComboPopulated is false on the edit path, so this assignment does not overwrite
        // the stored reminder with a 9 am default.
        dpDueDate.Value = ThisTask.DueDate;
        ManilaButton2.Text = UiTranslator.TranslateText(ThisTask.Importance.ToString());
        linkLabelAlarm.BackColor = ColorFromBool(ThisTask.ReminderSet);
        dpAlarmTime.Value = ThisTask.ReminderTime;
        dpAlarmDate.Value = ThisTask.ReminderTime;
        dpStartDate.Value = ThisTask.StartDate;

        if (ThisTask.ReminderSet == true)
        {
            PanelDates.Visible = true;
            linkLabelAlarm.BackColor = ColorFromBool(true);
        }

        // Raised only after all picker values are loaded, so the alarm syncing runs for user edits
        // only.
        IsDateComboPopulated = true;

        //Set the flag on the checkbox then enable them
        dpStartDate.Enabled = CheckBoxAlarmOn.Checked
            = dpStartDate.Value != State.EmptyDate;
        CheckBoxAlarmOn.Enabled = dpDueDate.Enabled = CheckBoxSetDue.Checked
            = dpDueDate.Value != State.EmptyDate;

        ShowDatePanel();
        ShowDatesPanel();
        // The start date is usable only when a due date is set, the same rule
        // CheckBoxSetDue_CheckStateChanged applies.
        if (!CheckBoxSetDue.Checked)
        {
            dpStartDate.Enabled = false;
        }
    }

    /// <summary>
    /// Take the values from the form and put them in the personal date manager task object.
    /// </summary>
    /// <param name="thisTask"></param>
    private void TaskSave(Task thisTask)
    {
        thisTask.Body = TextBox1.Text;
        thisTask.Subject = ManilaNewTextBox1.Text;
        thisTask.Categories = GetCategories();
        thisTask.Complete = CheckBoxComplete.Checked;
        thisTask.Importance = GetSelectedImportance();
        // Whether a reminder is set comes from the alarm label's color. Only dpAlarmTime is saved,
        // since FixAlarmTimeAndDate keeps dpAlarmDate equal to it.
        thisTask.ReminderSet = BoolFromColor(linkLabelAlarm.BackColor);
        thisTask.ReminderTime = dpAlarmTime.Value;
        thisTask.StartDate = dpStartDate.Value;
        thisTask.DueDate = dpDueDate.Value;
    }

    /// <summary>
    /// Compare each field in the form with the task.  
    /// Used to see if the user needs to be warned about saving.
    /// </summary>
    private bool RecordIsDirty()
    {
        if (ThisTask.Body != TextBox1.Text)
        {
            return true;
        }
        if (ThisTask.Subject != ManilaNewTextBox1.Text)
        {
            return true;
        }
        // GetCategories maps the "none" caption to an empty string, so an empty stored value is
        // not reported as a change.
        if (ThisTask.Categories != GetCategories())
        {
            return true;
        }
        if (ThisTask.Complete != CheckBoxComplete.Checked)
        {
            return true;
        }
        if (ThisTask.DueDate != dpDueDate.Value)
        {
            return true;
        }
        if (ThisTask.Importance != GetSelectedImportance())
        {
            return true;
        }
        if (ThisTask.ReminderSet != BoolFromColor(linkLabelAlarm.BackColor))
        {
            return true;
        }
        if (ThisTask.StartDate != dpStartDate.Value)
        {
            return true;
        }
        // Compares the full date and time, so a reminder moved by minutes counts as a change.
        return ThisTask.ReminderTime != dpAlarmTime.Value;
    }

    /// <summary>
    /// Task objct cannot substitute the string for the button.  It has to be converted to an Importance value first.
    /// </summary>
    /// <returns></returns>
    public Importance GetSelectedImportance()
    {
        if (ManilaButton2.Text == State.GuiText.LowImportanceText)
        {
            return Importance.Low;
        }
        if (ManilaButton2.Text == State.GuiText.MediumImportanceText)
        {
            return Importance.Normal;
        }
        // Any caption other than the low or normal text, including an untranslated one, is saved
        // as High.
        return Importance.High;
    }

    /// <summary>
    /// Get the categories shown on the categories button, empty when none are selected
    /// </summary>
    public string GetCategories()
    {
        if (ManilaButton3.Text == State.GuiText.NoneText)
        {
            return string.Empty;
        }
        return ManilaButton3.Text;
    }

    /// <summary>
    /// Show the categories on the categories button, or the text for none when empty.
    /// </summary>
    /// <param name="ComboBoxItem"></param>
    public void SetCategories(string ComboBoxItem)
    {
        ManilaButton3.Text = ComboBoxItem == string.Empty ? State.GuiText.NoneText : ComboBoxItem;
    }

    /// <summary>
    /// Get the translated names of the values of an enum
    /// </summary>
    /// <param name="enumType"></param>
    /// <returns></returns>
    public static string[] GetEnumNames(Type enumType)
    {
        // Only types whose base type matches the one named in the string table are accepted.
        // Anything else throws ArgumentException.
        if (enumType.BaseType != Type.GetType(StringTable.GetString(843172335)))
        {
            throw new ArgumentException(StringTable.GetString(843172345));
        }
        // Public static fields of an enum are its members, so their names give one translated
        // caption per value.
        FieldInfo[] fields = enumType.GetFields(BindingFlags.Public | BindingFlags.Static);
        string[] names = new string[fields.Length];
        for (int i = 0; i < fields.Length; i++)
        {
            names[i] = UiTranslator.TranslateText(fields[i].Name);
        }
        return names;
    }

    /// <summary>
    /// Keep both alarm pickers on the same value when one of them is changed.
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void FixAlarmTimeAndDate(object sender, EventArgs e)
    {
        DismissInputPanel();
        if (IsDateComboPopulated == false)
        {
            return;
        }

        // Assigning the pickers below raises ValueChanged again. Clearing the flag first makes
        // that nested call return instead of recursing.
        IsDateComboPopulated = false;

        //Copy the changed value into both alarm pickers
        dpAlarmTime.Value = dpAlarmDate.Value = ((DateTimePicker)sender).Value;

        IsDateComboPopulated = true;
    }

    /// <summary>
    /// When the due date changes the alarm is set to the day of the due date at 9 am.
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void dpDueDate_ValueChanged(object sender, EventArgs e)
    {
        if (IsDateComboPopulated == false)
        {
            return;
        }

        // Clearing the flag also stops FixAlarmTimeAndDate from reacting to the two alarm
        // assignments below.
        IsDateComboPopulated = false;

        //Do not use the time that is on the due date, just set it to 9 am when changed
        dpAlarmTime.Value = dpAlarmDate.Value = new DateTime(dpDueDate.Value.Year,
                                                             dpDueDate.Value.Month,
                                                             dpDueDate.Value.Day,
                                                             9, 0, 0);

        IsDateComboPopulated = true;
    }

    /// <summary>
    /// Enable or disable the due date when its check box changes.
    /// Turning the due date off also turns the start date off.
    /// </summary>
    /// <returns></returns>
    private void CheckBoxSetDue_CheckStateChanged(bool obj)
    {
        if (IsCheckBoxPopulating == false)
        {
            return;
        }

        // Setting CheckBoxAlarmOn below would otherwise re-enter the check box handlers.
        IsCheckBoxPopulating = false;

        //Turn all date related items on or off, set the default values as needed.
        if (CheckBoxSetDue.Checked)
        {
            dpDueDate.Enabled = true;
            // Turning the due date on defaults it to now. Because IsDateComboPopulated is true,
            // this also moves the alarm to 9 am today.
            dpDueDate.Value = DateTime.Now;
            CheckBoxAlarmOn.Enabled = true;
        }
        else
        {
            dpDueDate.Enabled = false;
            // Turning the due date off also clears and disables the start date, so a start date
            // never exists without a due date.
            dpDueDate.Value = State.EmptyDate;
            CheckBoxAlarmOn.Checked = false;
            CheckBoxAlarmOn.Enabled = false;
            dpStartDate.Enabled = false;
            dpStartDate.Value = State.EmptyDate;
        }

        IsCheckBoxPopulating = true;
    }

    /// <summary>
    /// Enable or disable the start date when its check box changes.
    /// </summary>
    /// <returns></returns>
    private void CheckBoxAlarmOn_CheckStateChanged(bool obj)
    {
        if (IsCheckBoxPopulating == false)
        {
            return;
        }

        IsCheckBoxPopulating = false;

        //Turn the start date on or off
        if (CheckBoxAlarmOn.Checked)
        {
            dpStartDate.Enabled = true;
            // The start date defaults to now. ValidRecord rejects the record if this falls on a
            // day after the due date.
            dpStartDate.Value = DateTime.Now;
        }
        else
        {
            dpStartDate.Enabled = false;
            dpStartDate.Value = State.EmptyDate;
        }

        IsCheckBoxPopulating = true;
    }

    /// <summary>
    /// Turn the alarm on or off
    /// </summary>
    /// <returns></returns>
    private void linkLabelAlarm_Click(object sender, EventArgs e)
    {
        //Convert the color based on state.
        linkLabelAlarm.BackColor = ColorFromBool(!BoolFromColor(linkLabelAlarm.BackColor));
        // Shows or hides the alarm pickers to match the new label state, and fills in a default
        // alarm when needed.
        ShowDatePanel();
    }

    /// <summary>
    /// All complex hide and  show logic for alarms is here
    /// </summary>
    private void ShowDatePanel()
    {
        PanelDates.Visible = dpAlarmTime.Visible = dpAlarmDate.Visible = BoolFromColor(linkLabelAlarm.BackColor);

        // A newly turned-on alarm with no time takes the due date, or tomorrow if there is none.
        // Only dpAlarmTime is set here, and FixAlarmTimeAndDate copies it to dpAlarmDate.
        if (BoolFromColor(linkLabelAlarm.BackColor) && dpAlarmTime.Value == State.EmptyDate)
        {
            dpAlarmTime.Value = (dpDueDate.Value != State.EmptyDate) ? dpDueDate.Value : DateTime.Now.AddDays(1);
        }
    }

    /// <summary>
    /// Show or hide the date panel when the user presses log date
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void LinkLabelDates_Click(object sender, EventArgs e)
    {
        //Convert the color based on state.
        linkLabelDates.BackColor = ColorFromBool(!BoolFromColor(linkLabelDates.BackColor));
        ShowDatesPanel();
    }

    /// <summary>
    /// show and hide the date controls
    /// </summary>
    /// <returns></returns>
    private void ShowDatesPanel()
    {
        PanelAlarms.Visible = BoolFromColor(linkLabelDates.BackColor);
    }

    /// <summary>
    /// Let the user pick the importance of the task
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void ManilaButton2_Click(object sender, EventArgs e)
    {
        DismissInputPanel();
        CategoryPickerForm2 picker = new CategoryPickerForm2(StringTable.GetString(843172318), ManilaButton2.Text,
            GetEnumNames(typeof(Importance)));
        picker.ShowDialog();
        picker.Dispose();
        // The chosen value is read from a static field after the modal dialog closes, and it
        // becomes the button caption that GetSelectedImportance parses.
        ManilaButton2.Text = CategoryPickerForm2.SelectedValue;
    }

    /// <summary>
    /// Let the user pick the categories of the task
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void ManilaButton3_Click(object sender, EventArgs e)
    {
        DismissInputPanel();
        System.Windows.Forms.Application.DoEvents();
        CategoryPickerForm3 picker = new CategoryPickerForm3(GetCategories());
        picker.ShowDialog();
        picker.Dispose();
        // An empty selection is shown as the "none" caption by SetCategories.
        SetCategories(CategoryPickerForm3.SelectedCategory);
        System.Windows.Forms.Application.DoEvents();
    }

    /// <summary>
    /// Edit the notes of the task in a separate form
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void ManilaButton4_Click(object sender, EventArgs e)
    {
        DismissInputPanel();
        EntryForm entry = new EntryForm(TextBox1.Text);
        entry.ShowDialog();
        entry.Dispose();
        // The notes come back through a static field once the modal editor closes, and they
        // replace TextBox1's text.
        TextBox1.Text = EntryForm.ResultText;
    }

    /// <summary>
    /// Close the form
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void ManilaButton6_Click(object sender, EventArgs e)
    {
        CloseTaskManager();
    }

    /// <summary>
    /// Save the record
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void ManilaButton5_Click(object sender, EventArgs e)
    {
        Save();
    }

    /// <summary>
    /// Show the context menu
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void ManilaButton1_Click(object sender, EventArgs e)
    {
        // The point is relative to the Sharing button, at half the form's width and height.
        ContextMenu1.Show(ManilaButton1, new Point((int)Width / 2, (int)Height / 2));
    }

    /// <summary>
    /// Send the task by email
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void MenuItem1_Click(object sender, EventArgs e)
    {
        //Get the accounts collection.
        EmailAccountCollection acc = State.Session.EmailAccounts;
        EmailMessage message = new EmailMessage();
        message.Subject = "Task: " + ManilaNewTextBox1.Text;
        message.BodyText = "Task: " + ManilaNewTextBox1.Text + "\nNotes: " + TextBox1.Text;

        //Create a new message using the account object, or let the messaging program pick one
        //when the phone has none.
        if (acc.Count > 0)
            MessagingApplication.DisplayComposeForm(acc[0], message);
        else
            MessagingApplication.DisplayComposeForm(message);
    }

    /// <summary>
    /// Send an SMS with the subject of the task
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void MenuItem2_Click(object sender, EventArgs e)
    {
        SmsMessage sms = new SmsMessage();
        // Only the subject is sent by text message, not the notes.
        sms.Body = ManilaNewTextBox1.Text;
        MessagingApplication.DisplayComposeForm(sms);
    }

    #endregion

    #region controls

    private System.ComponentModel.IContainer components;
    private ManilaHeader ManilaHeader1;
    private ManilaCheckBox CheckBoxComplete;
    private System.Windows.Forms.Label Label2;
    private ManilaNewTextBox ManilaNewTextBox1;
    private Microsoft.WindowsCE.Forms.InputPanel InputPanel1;
    private System.Windows.Forms.Panel Panel1;
    private System.Windows.Forms.DateTimePicker dpDueDate;
    private System.Windows.Forms.Label Label1;
    private ValtaTia.ManilaDotNetSDK.ManilaButton ManilaButton3;
    private System.Windows.Forms.Splitter Splitter1;
    private System.Windows.Forms.DateTimePicker dpAlarmDate;
    private System.Windows.Forms.DateTimePicker dpAlarmTime;
    private System.Windows.Forms.LinkLabel linkLabelAlarm;
    private ValtaTia.ManilaDotNetSDK.ManilaButton ManilaButton4;
    private System.Windows.Forms.DateTimePicker dpStartDate;
    private System.Windows.Forms.Label Label3;
    private System.Windows.Forms.TextBox TextBox1;
    private ValtaTia.ManilaDotNetSDK.ManilaButton ManilaButton2;
    private System.Windows.Forms.TextBox TextBox9;
    private System.Windows.Forms.LinkLabel linkLabelDates;
    private System.Windows.Forms.Panel PanelAlarms;
    private System.Windows.Forms.LinkLabel linkLabelLogMeeting;
    private System.Windows.Forms.Panel PanelDates;
    private System.Windows.Forms.Label lblDueDate;
    private System.Windows.Forms.Panel PanelShowDates;
    private ManilaCheckBox CheckBoxAlarmOn;
    private ManilaCheckBox CheckBoxSetDue;
    private System.Windows.Forms.Label lblAlarmDate;
    private System.Windows.Forms.Panel Panel5;
    private System.Windows.Forms.Button ManilaButton1;
    private System.Windows.Forms.Button ManilaButton5;
    private System.Windows.Forms.Button ManilaButton6;
    private System.Windows.Forms.ContextMenu ContextMenu1;
    private System.Windows.Forms.MenuItem MenuItem1;
    private System.Windows.Forms.MenuItem MenuItem2;
    private Microsoft.WindowsCE.Forms.InputPanel input2;

    #endregion

    #region variables


    /// <summary>
    /// True when a new task is being created
    /// </summary>
    private readonly bool IsNewTask;

    /// <summary>
    /// Guards the check boxes against changes made by their own handlers
    /// </summary>
    private bool IsCheckBoxPopulating;

    /// <summary>
    /// Guards the date pickers against changes made by their own handlers
    /// </summary>
    private bool IsDateComboPopulated;

    /// <summary>
    /// The task that is shown in the form
    /// </summary>
    private Task ThisTask;

    #endregion
}
