/*
 * Shows an unhandled exception to the user and keeps a copy of the report on disk. The constructor
 * builds one report string from the exception's message, inner exception and stack trace. It then
 * writes that string to a timestamped file under the application's data directory and shows both
 * the file path and the full text in the form. The send button copies the same report into a new
 * e-mail and opens the compose screen, so the user still chooses whether to send it. The close
 * button only closes the form.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Microsoft.WindowsCE.Forms;
using Microsoft.WindowsMobile.PocketOutlook;

public sealed class ErrorReportForm : Form
{
  private IContainer components;
  private Panel buttonPanel;
  private Button sendButton;
  private Button closeButton;
  private Label titleLabel;
  private TextBox detailsTextBox;
  private Label savedToLabel;
  private Label logPathLabel;
  private Label detailsLabel;
  private Label hintLabel;
  private InputPanel inputPanel;
  /// <summary>
  /// Kept so that the send handler can reuse the exception message in the e-mail subject.
  /// </summary>
  private Exception reportedException;
  private string logPath;
  /// <summary>
  /// Built once in the constructor; the log file, the text box and the e-mail body all show this
  /// same string.
  /// </summary>
  private string reportText;

  public ErrorReportForm (Exception exception)

  {
    reportedException = exception;
    InitializeComponent ();
    // The report must be built before WriteLogFile runs, because that method writes this field.
    // The inner exception is concatenated as an object, so a null inner exception adds nothing to
    // the text.
    reportText = StringTable.GetString(843169826) + exception.Message + StringTable.GetString(843169843) + exception.InnerException + StringTable.GetString(843169894) + exception.StackTrace;
    // WriteLogFile sets logPath, so it has to run before the label below reads that field.
    WriteLogFile ();
    logPathLabel.Text = logPath;
    detailsTextBox.Text = reportText;
    }

  protected override void Dispose (bool disposing)

  {
    // The components container owns the input panel, because the panel was created with it, so
    // disposing the container releases the panel too.
    if (disposing && components != null)
      components.Dispose ();
    base.Dispose (disposing);
    }

  private void InitializeComponent ()

  {
    components = new Container ();
    buttonPanel = new Panel ();
    sendButton = new Button ();
    closeButton = new Button ();
    titleLabel = new Label ();
    detailsTextBox = new TextBox ();
    savedToLabel = new Label ();
    logPathLabel = new Label ();
    detailsLabel = new Label ();
    hintLabel = new Label ();
    // Passing the container ties the input panel's lifetime to the form's Dispose.
    inputPanel = new InputPanel (components);
    // Layout is suspended while all docking and sizes are set, and resumed once at the end, so
    // that no layout pass runs on a half-built form.
    buttonPanel.SuspendLayout ();
    SuspendLayout ();
    buttonPanel.Controls.Add (sendButton);
    buttonPanel.Controls.Add (closeButton);
    buttonPanel.Dock = DockStyle.Bottom;
    buttonPanel.Location = new Point (0, 577);
    buttonPanel.Name = StringTable.GetString(843170671);
    buttonPanel.Size = new Size (480, 63);
    sendButton.BackColor = Color.DimGray;
    sendButton.Dock = DockStyle.Fill;
    sendButton.ForeColor = Color.White;
    sendButton.Location = new Point (0, 0);
    sendButton.Name = StringTable.GetString(843170501);
    sendButton.Size = new Size (240, 63);
    sendButton.TabIndex = 0;
    sendButton.Text = StringTable.GetString(843170523);
    sendButton.Click += OnSendClick;
    closeButton.BackColor = Color.DimGray;
    // Inside the panel, the close button is docked to the right at 240 pixels wide first, so the
    // send button fills only the 240 pixels left on the other side.
    closeButton.Dock = DockStyle.Right;
    closeButton.ForeColor = Color.White;
    closeButton.Location = new Point (240, 0);
    closeButton.Name = StringTable.GetString(843170535);
    closeButton.Size = new Size (240, 63);
    closeButton.TabIndex = 0;
    closeButton.Text = StringTable.GetString(843170549);
    closeButton.Click += delegate
    {
    Close ();
    }

    ;
    titleLabel.BackColor = Color.DarkGray;
    titleLabel.Dock = DockStyle.Top;
    titleLabel.Font = new Font (StringTable.GetString(843170410), 10f, FontStyle.Bold);
    titleLabel.Location = new Point (0, 0);
    titleLabel.Name = StringTable.GetString(843170673);
    titleLabel.Size = new Size (480, 53);
    titleLabel.Text = StringTable.GetString(843170053);
    titleLabel.TextAlign = ContentAlignment.TopCenter;
    detailsTextBox.BackColor = Color.Gainsboro;
    detailsTextBox.Dock = DockStyle.Fill;
    detailsTextBox.Font = new Font (StringTable.GetString(843170410), 7f, FontStyle.Regular);
    detailsTextBox.Location = new Point (0, 140);
    detailsTextBox.Multiline = true;
    detailsTextBox.Name = StringTable.GetString(843170085);
    detailsTextBox.ReadOnly = true;
    detailsTextBox.ScrollBars = ScrollBars.Vertical;
    detailsTextBox.Size = new Size (480, 376);
    detailsTextBox.TabIndex = 2;
    // Focusing the read-only text box would normally raise the soft keyboard; hiding it keeps the
    // report visible.
    detailsTextBox.GotFocus += delegate
    {
    inputPanel.Enabled = false;
    }

    ;
    savedToLabel.BackColor = Color.Silver;
    savedToLabel.Dock = DockStyle.Top;
    savedToLabel.Font = new Font (StringTable.GetString(843170410), 8f, FontStyle.Regular);
    savedToLabel.Location = new Point (0, 53);
    savedToLabel.Name = StringTable.GetString(843170096);
    savedToLabel.Size = new Size (480, 29);
    savedToLabel.Text = StringTable.GetString(843170117);
    logPathLabel.BackColor = Color.LightGray;
    logPathLabel.Dock = DockStyle.Top;
    logPathLabel.Font = new Font (StringTable.GetString(843170410), 8f, FontStyle.Regular);
    logPathLabel.Location = new Point (0, 82);
    logPathLabel.Name = StringTable.GetString(843170151);
    logPathLabel.Size = new Size (480, 29);
    logPathLabel.Text = StringTable.GetString(843170482);
    logPathLabel.TextAlign = ContentAlignment.TopCenter;
    detailsLabel.BackColor = Color.Silver;
    detailsLabel.Dock = DockStyle.Top;
    detailsLabel.Font = new Font (StringTable.GetString(843170410), 8f, FontStyle.Regular);
    detailsLabel.Location = new Point (0, 111);
    detailsLabel.Name = StringTable.GetString(843170161);
    detailsLabel.Size = new Size (480, 29);
    detailsLabel.Text = StringTable.GetString(843170182);
    hintLabel.BackColor = Color.Silver;
    hintLabel.Dock = DockStyle.Bottom;
    hintLabel.Font = new Font (StringTable.GetString(843170410), 7f, FontStyle.Regular);
    hintLabel.Location = new Point (0, 516);
    hintLabel.Name = StringTable.GetString(843170220);
    hintLabel.Size = new Size (480, 61);
    hintLabel.Text = StringTable.GetString(843170209);
    inputPanel.Enabled = true;
    // Any attempt to turn the soft keyboard on is undone at once, so it stays hidden while this
    // form is open.
    inputPanel.EnabledChanged += delegate
    {
    if (inputPanel.Enabled)
      {
    inputPanel.Enabled = false;
      }
    }

    ;
    // The layout was set at 192 DPI, so on a 96 DPI screen every size and position is halved. For
    // example, the 480 by 640 client area becomes 240 by 320.
    AutoScaleDimensions = new SizeF (192f, 192f);
    AutoScaleMode = AutoScaleMode.Dpi;
    AutoScroll = true;
    BackColor = Color.LightGray;
    ClientSize = new Size (480, 640);
    // Controls added later are docked first. The button panel docks at the bottom, then the title
    // and the three labels stack down from the top. The hint label sits above the buttons, and the
    // text box fills the space left between them, which matches the Location values set above.
    Controls.Add (detailsTextBox);
    Controls.Add (hintLabel);
    Controls.Add (detailsLabel);
    Controls.Add (logPathLabel);
    Controls.Add (savedToLabel);
    Controls.Add (titleLabel);
    Controls.Add (buttonPanel);
    Location = new Point (0, 0);
    Name = StringTable.GetString(843169814);
    Text = StringTable.GetString(843169814);
    WindowState = FormWindowState.Maximized;
    buttonPanel.ResumeLayout (false);
    ResumeLayout (false);
    }

  void WriteLogFile ()

  {
    // The time is written in full, with padded parts down to the second, so each report gets its
    // own name.
    logPath = pTasks.State.PathDirectory + StringTable.GetString(843169927) + DateTime.Now.ToString("yyyyMMddHHmmss", System.Globalization.CultureInfo.InvariantCulture) + StringTable.GetString(843170482);
    // File.CreateText overwrites any file already at this path. The writer is closed right after
    // the write, so the file is complete before the form is shown.
    TextWriter textWriter = File.CreateText (logPath);
    textWriter.Write (reportText);
    textWriter.Close ();
    }

  /// <summary>
  /// Nothing is sent from here: the message is handed to the platform compose screen, where the
  /// user can edit, send or discard it.
  /// </summary>
  private void OnSendClick (object sender, EventArgs e)

  {
    EmailMessage emailMessage = new EmailMessage ();
    // The subject joins the program version with the exception message, so reports can be told
    // apart without opening them.
    emailMessage.Subject = string.Concat (pTasks.State.Version, StringTable.GetString(843169947), reportedException.Message);
    emailMessage.BodyText = reportText;
    emailMessage.To.Add (new Recipient (StringTable.GetString(843169939), StringTable.GetString(843169977)));
    MessagingApplication.DisplayComposeForm (emailMessage);
    }
}
