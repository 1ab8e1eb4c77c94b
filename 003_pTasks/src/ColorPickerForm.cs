/*
 * Lets the user mix a colour with three 0–255 track bars for red, green and blue, showing each
 * value in a label and the mix in a preview label. Each bar's handler clamps its value and
 * rebuilds the preview colour, taking the other two channels from the preview's current colour, so
 * the preview holds the working mix. Save copies the preview into SelectedColor, and Cancel closes
 * leaving the colour passed in.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using ValtaTia.ManilaDotNetSDK;

public sealed class ColorPickerForm : Form
{
    public Color SelectedColor;

    private System.ComponentModel.IContainer components;
    private Panel borderPanel;
    private Label colourPreview;
    private ManilaHeader manilaHeader1;
    private ManilaTrackBar barr;
    private ManilaTrackBar barg;
    private ManilaTrackBar barb;
    private MainMenu mainMenu1;
    private MenuItem saveMenuItem;
    private MenuItem cancelMenuItem;
    private Label captionr;
    private Label captiong;
    private Label captionb;
    private Label labelr;
    private Label labelg;
    private Label labelb;

    public ColorPickerForm(Color colour)
    {
        InitializeComponent();
        SelectedColor = colour;
        manilaHeader1.Text = StringTable.GetString(843170930);
        // The designer code gives each bar a Minimum of 255, so the range is reset to 0–255 here
        // before the channel values are assigned.
        barr.Minimum = barg.Minimum = barb.Minimum = 0;
        barr.Maximum = barg.Maximum = barb.Maximum = 255;
        barr.Value = SelectedColor.R;
        barg.Value = SelectedColor.G;
        barb.Value = SelectedColor.B;
        labelr.Text = barr.Value.ToString();
        labelg.Text = barg.Value.ToString();
        labelb.Text = barb.Value.ToString();
        // The preview starts as the passed colour, replacing the designer default, because every
        // handler and Save read their channels from it.
        colourPreview.BackColor = SelectedColor;
    }

    private void barb_ValueChanged(object sender, int value)
    {
        // Need to validate the input because the corntrol will
        // sometimes give a scale > 255
        ManilaTrackBar bar = barb;
        if (bar.Value < 0)
            bar.Value = 0;
        if (bar.Value > 255)
            bar.Value = 255;
        labelb.Text = bar.Value.ToString();
        // Only blue changes. For example, a preview of (10, 20, 30) with the bar at 200 becomes
        // (10, 20, 200), fully opaque because the three-argument FromArgb uses full alpha.
        colourPreview.BackColor = Color.FromArgb(colourPreview.BackColor.R,
                                          colourPreview.BackColor.G,
                                          bar.Value);
    }

    private void barg_ValueChanged(object sender, int value)
    {
        // Need to validate the input because the corntrol will
        // sometimes give a scale > 255
        ManilaTrackBar bar = barg;
        if (bar.Value < 0)
            bar.Value = 0;
        if (bar.Value > 255)
            bar.Value = 255;
        labelg.Text = bar.Value.ToString();
        colourPreview.BackColor = Color.FromArgb(colourPreview.BackColor.R,
                                          bar.Value,
                                          colourPreview.BackColor.B);
    }

    private void barr_ValueChanged(object sender, int value)
    {
        ManilaTrackBar bar = barr;
        // Same clamp as the green and blue handlers; it keeps Color.FromArgb from throwing on a
        // channel outside 0–255.
        if (bar.Value < 0)
            bar.Value = 0;
        if (bar.Value > 255)
            bar.Value = 255;
        labelr.Text = bar.Value.ToString();
        // Reads bar.Value rather than the value argument, so the clamped value is what reaches the
        // preview.
        colourPreview.BackColor = Color.FromArgb(bar.Value,
                                          colourPreview.BackColor.G,
                                          colourPreview.BackColor.B);
    }

    private void saveButton_Click(object sender, EventArgs e)
    {
        SelectedColor = colourPreview.BackColor;
        Close();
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
        borderPanel = new Panel();
        colourPreview = new Label();
        mainMenu1 = new MainMenu();
        saveMenuItem = new MenuItem();
        cancelMenuItem = new MenuItem();
        captionr = new Label();
        captiong = new Label();
        captionb = new Label();
        labelr = new Label();
        labelg = new Label();
        labelb = new Label();
        barb = new ManilaTrackBar();
        barg = new ManilaTrackBar();
        barr = new ManilaTrackBar();
        manilaHeader1 = new ManilaHeader();
        borderPanel.SuspendLayout();
        SuspendLayout();

        borderPanel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
        borderPanel.BackColor = Color.DimGray;
        borderPanel.Controls.Add(colourPreview);
        borderPanel.Location = new Point(11, 230);
        borderPanel.Name = StringTable.GetString(843170973);
        borderPanel.Size = new Size(458, 341);

        colourPreview.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
        colourPreview.BackColor = Color.WhiteSmoke;
        colourPreview.Location = new Point(3, 3);
        colourPreview.Name = StringTable.GetString(843170963);
        colourPreview.Size = new Size(452, 335);

        mainMenu1.MenuItems.Add(saveMenuItem);
        mainMenu1.MenuItems.Add(cancelMenuItem);

        saveMenuItem.Text = StringTable.GetString(843170568);
        saveMenuItem.Click += new EventHandler(saveButton_Click);

        cancelMenuItem.Text = StringTable.GetString(843170561);
        cancelMenuItem.Click += delegate { Close(); };

        captionr.Location = new Point(17, 83);
        captionr.Name = StringTable.GetString(843170673);
        captionr.Size = new Size(23, 26);
        captionr.Text = StringTable.GetString(843170978);
        captionr.TextAlign = ContentAlignment.TopRight;

        captiong.Location = new Point(17, 130);
        captiong.Name = StringTable.GetString(843170096);
        captiong.Size = new Size(23, 26);
        captiong.Text = StringTable.GetString(843171002);
        captiong.TextAlign = ContentAlignment.TopRight;

        captionb.Location = new Point(17, 179);
        captionb.Name = StringTable.GetString(843170161);
        captionb.Size = new Size(23, 26);
        captionb.Text = StringTable.GetString(843170994);
        captionb.TextAlign = ContentAlignment.TopRight;

        labelr.Location = new Point(403, 83);
        labelr.Name = StringTable.GetString(843170220);
        labelr.Size = new Size(63, 26);
        labelr.Text = StringTable.GetString(843170393);
        labelr.TextAlign = ContentAlignment.TopRight;

        labelg.Location = new Point(403, 130);
        labelg.Name = StringTable.GetString(843171018);
        labelg.Size = new Size(63, 26);
        labelg.Text = StringTable.GetString(843170393);
        labelg.TextAlign = ContentAlignment.TopRight;

        labelb.Location = new Point(403, 179);
        labelb.Name = StringTable.GetString(843171039);
        labelb.Size = new Size(63, 26);
        labelb.Text = StringTable.GetString(843170393);
        labelb.TextAlign = ContentAlignment.TopRight;

        barb.Location = new Point(58, 185);
        barb.Minimum = 255;
        barb.Name = StringTable.GetString(843171052);
        barb.Size = new Size(339, 39);
        barb.TabIndex = 3;
        barb.Text = StringTable.GetString(843171066);
        barb.Value = 1;
        barb.ValueChanged += new ManilaTrackBar.ValueChangedEventHandler(barb_ValueChanged);

        barg.Location = new Point(58, 136);
        barg.Minimum = 255;
        barg.Name = StringTable.GetString(843172608);
        barg.Size = new Size(339, 39);
        barg.TabIndex = 3;
        barg.Text = StringTable.GetString(843171066);
        barg.Value = 1;
        barg.ValueChanged += new ManilaTrackBar.ValueChangedEventHandler(barg_ValueChanged);

        barr.Location = new Point(58, 89);
        barr.Minimum = 255;
        barr.Name = StringTable.GetString(843171066);
        barr.Size = new Size(339, 39);
        barr.TabIndex = 3;
        barr.Text = StringTable.GetString(843171066);
        barr.Value = 1;
        barr.ValueChanged += new ManilaTrackBar.ValueChangedEventHandler(barr_ValueChanged);

        manilaHeader1.Dock = DockStyle.Top;
        manilaHeader1.Location = new Point(0, 0);
        manilaHeader1.Name = StringTable.GetString(843170627);
        manilaHeader1.Size = new Size(480, 66);

        AutoScaleDimensions = new SizeF(192F, 192F);
        AutoScaleMode = AutoScaleMode.Dpi;
        AutoScroll = true;
        BackColor = Color.LightGray;
        ClientSize = new Size(480, 588);
        ControlBox = false;
        Controls.Add(labelb);
        Controls.Add(labelg);
        Controls.Add(captionb);
        Controls.Add(labelr);
        Controls.Add(captiong);
        Controls.Add(captionr);
        Controls.Add(barb);
        Controls.Add(barg);
        Controls.Add(barr);
        Controls.Add(manilaHeader1);
        Controls.Add(borderPanel);
        ForeColor = Color.Black;
        Location = new Point(0, 0);
        Menu = mainMenu1;
        Name = StringTable.GetString(843172654);
        Text = StringTable.GetString(843172654);
        WindowState = FormWindowState.Maximized;
        borderPanel.ResumeLayout(false);
        ResumeLayout(false);
    }
}
