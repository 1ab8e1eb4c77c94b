/*
 * Draws one task as a two-line row in a list and handles taps on it. RefreshContent must run
 * before Render: it sets the scale, fonts, background brush and the two text lines from the task
 * and the global display settings. Render only draws what RefreshContent has prepared, and it
 * stores the row bounds so that OnMouseUp can hit-test a tap. A tap on the right part of the row
 * goes to ToggleComplete, which may ask for confirmation. A tap anywhere else opens the task
 * editor. Both paths end by refreshing the main task list. The brushes and pen are static and
 * shared by every row.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Imaging;
using System.Reflection;
using Microsoft.WindowsMobile.PocketOutlook;
using ValtaTia.ManilaDotNetSDK;

public sealed class TaskListItem : ManilaPanelCheckBoxItem, KListControl.IKListItem
{
  public readonly Task SourceTask;

  public TaskListItem (Task task)

  {
    SourceTask = task;
    InitBrushes ();
    base.ShowSeparator = false;
    base.SeparatorColor = Color.Red;
    }

  /// <summary>
  /// This field stays null for tasks that RefreshContent gives no colour to, and then Render fills
  /// no background.
  /// </summary>
  SolidBrush backgroundBrush;
  Font line1Font;
  Font line2Font;
  public bool CanToggleComplete;
  ItemId itemId;
  string line1Text;
  string line2Text;
  /// <summary>
  /// Set to 1 on VGA screens and 0.5 otherwise. Every offset and height from the settings is
  /// multiplied by it, because those settings are given in VGA pixels.
  /// </summary>
  float scale;
  public bool IsReadOnly;
  /// <summary>
  /// This is the last rectangle Render drew into. OnMouseUp uses its Y to place the tap zone.
  /// </summary>
  Rectangle bounds;
  static SolidBrush urgentBrush;
  static SolidBrush overdueBrush;
  static SolidBrush nonUrgentBrush;
  /// <summary>
  /// Set while ToggleComplete resets Checked. Any call to ToggleComplete made during that reset
  /// returns at once.
  /// </summary>
  public bool IsUpdating;
  static SolidBrush textBrush = new SolidBrush(Color.Black);
  static Pen separatorPen;

  public void Render (Graphics graphics, Rectangle rect, bool selected)

  {
    bounds = rect;
    // Only the height is scaled. For example, a ListHeight of 80 draws a row 40 pixels tall on a
    // non-VGA screen.
    rect.Height = (int)(pTasks.State.Settings.ListHeight * scale);

    if (backgroundBrush != null)
      graphics.FillRectangle (backgroundBrush, rect);
    float line1X = scale * ((pTasks.State.Settings.ImportanceIconsShow ? pTasks.State.Settings.ImportanceIconsTextOffset + pTasks.State.Settings.Line1OffsetX : pTasks.State.Settings.Line1OffsetX));
    float line2X = scale * ((pTasks.State.Settings.ImportanceIconsShow ? pTasks.State.Settings.ImportanceIconsTextOffset + pTasks.State.Settings.Line2OffsetX : pTasks.State.Settings.Line2OffsetX));
    float line1Y = rect.Y + scale * pTasks.State.Settings.Line1OffsetY;
    float line2Y = rect.Y + scale * pTasks.State.Settings.Line2OffsetY;
    graphics.DrawString (line1Text, line1Font, textBrush, line1X, line1Y);
    graphics.DrawString (line2Text, line2Font, textBrush, line2X, line2Y);

    if (pTasks.State.Settings.ImportanceIconsShow)
      DrawImportanceIcon (graphics, rect);
    DrawCheckBox (rect, graphics);
    if (pTasks.State.Settings.ItemSeparators)
      graphics.DrawLine (separatorPen, 0, rect.Y, rect.Width, rect.Y);
    }

  public void OnMouseUp (int x, int y, bool clicked)

  {
    if (!base.Enabled)
      return;
    // The tap zone is the rightmost 30 percent of the parent's width. On a 480-pixel list, that is
    // x from 336 to 480, at the row's drawn Y and the item's unscaled height.
    Rectangle rectangle = new Rectangle ((int)(base.Parent.Width - base.Parent.Width * 0.3), bounds.Y, (int)(base.Parent.Width * 0.3), base.Height);

    // Both actions need a completed click and CanToggleComplete set. A tap inside the zone toggles
    // completion; any other tap opens the details.
    if (clicked && CanToggleComplete) {
      if (rectangle.Contains (x, y)) {
        base.Checked = !base.Checked;
        SetCheckedCore (base.Checked);
        ToggleComplete (this);
        return;
        }
      ShowDetails (this);
      }
    }

  public void ShowDetails (object sender)

  {
    if (IsReadOnly)
      return;
    // The editor is opened by the item's stored id and shown modally. It is disposed before the
    // list is rebuilt, so edits made in it appear in the refreshed list.
    TaskEditorForm frm = new TaskEditorForm (((TaskListItem)sender).itemId);
    frm.ShowDialog ();
    frm.Dispose ();
    pTasks.State.frmMain.RefreshTasks ();
    }

  void InitBrushes ()

  {
    // Only the first instance creates the shared brushes and pen. Later instances reuse them, so
    // colour settings are read only once.
    if (urgentBrush != null)
      return;

    urgentBrush = new SolidBrush (Color.FromArgb (pTasks.State.Settings.ColorUrgent));
    overdueBrush = new SolidBrush (Color.FromArgb (pTasks.State.Settings.ColorOverdue));
    nonUrgentBrush = new SolidBrush (Color.FromArgb (pTasks.State.Settings.ColorNonUrgent));

    separatorPen = new Pen (Color.FromArgb (pTasks.State.Settings.ColorSeparator));
    }

  public void RefreshContent ()

  {
    if (Common.ScreenIsVGA)
      scale = 1f;
    else
      scale = 0.5f;
    // The old fonts are disposed before new ones are made, because this method can run many times
    // for the same row.
    if (line1Font != null)
      line1Font.Dispose ();
    if (line2Font != null)
      line2Font.Dispose ();
    line1Font = new Font (StringTable.GetString (843171316), pTasks.State.Settings.Line1FontSize, IsReadOnly ? (SourceTask.Complete ? FontStyle.Strikeout : (pTasks.State.Settings.Line1UseBold ? FontStyle.Bold : FontStyle.Regular)) : (pTasks.State.Settings.Line1UseBold ? FontStyle.Bold : FontStyle.Regular));
    line2Font = new Font (StringTable.GetString (843171316), pTasks.State.Settings.Line2FontSize, IsReadOnly ? (SourceTask.Complete ? FontStyle.Strikeout : (pTasks.State.Settings.Line2UseItalic ? FontStyle.Italic : FontStyle.Regular)) : (pTasks.State.Settings.Line2UseItalic ? FontStyle.Italic : FontStyle.Regular));
    if (pTasks.State.Settings.UseColours) {
      // Later checks overwrite earlier ones, so an overdue task gets the overdue colour whatever
      // its importance. Normal importance that is not overdue leaves the brush as it was.
      if (SourceTask.Importance == Importance.High)
        backgroundBrush = urgentBrush;
      if (SourceTask.Importance == Importance.Low)
        backgroundBrush = nonUrgentBrush;
      if (SourceTask.DueDate != pTasks.State.EmptyDate && SourceTask.DueDate < DateTime.Now)
        backgroundBrush = overdueBrush;
      }
    // The base item's own text is cleared, because Render draws line1Text and line2Text itself.
    base.MainText = (base.SecondaryText = string.Empty);
    base.Height = pTasks.State.Settings.ListHeight;
    // Read-only rows never show a tick; for them, completion shows only as strikeout.
    if (IsReadOnly)
      base.Checked = false;
    else
      base.Checked = SourceTask.Complete;
    itemId = SourceTask.ItemId;
    line1Text = string.Empty;
    line1Text += FormatSubject ();
    if (pTasks.State.Settings.ShowStartLine1)
      line1Text += FormatStartDate ();
    if (pTasks.State.Settings.ShowDueLine1)
      line1Text += FormatDueDate ();
    line2Text = string.Empty;
    if (pTasks.State.Settings.ShowCategory && !string.IsNullOrEmpty (SourceTask.Categories))
      line2Text = line2Text + SourceTask.Categories + StringTable.GetString (843170393);
    if (pTasks.State.Settings.ShowStartLine2)
      line2Text += FormatStartDate ();
    if (pTasks.State.Settings.ShowDueLine2)
      line2Text += FormatDueDate ();
    if (pTasks.State.Settings.IndicateBodyText)
      line2Text += (SourceTask.Body.Length > 0 ? StringTable.GetString(843170845) + pTasks.State.GuiText.NotesIndicatorText + StringTable.GetString(843170837) : string.Empty);
    if (pTasks.State.Settings.IndicateReminder)
      line2Text += (SourceTask.ReminderSet ? StringTable.GetString(843170845) + pTasks.State.GuiText.ReminderIndicatorText + StringTable.GetString(843170837) : string.Empty);
    }

  string FormatSubject ()

  {
    // The subject is cut only when it is more than three characters longer than the limit. For
    // example, with a limit of 20, a 23-character subject is shown whole, while a 24-character one
    // becomes 20 characters plus the suffix.
    string str = (SourceTask.Subject.Length > pTasks.State.Settings.SubjectCharactersVisible + 3 ? SourceTask.Subject.Substring (0, pTasks.State.Settings.SubjectCharactersVisible) + StringTable.GetString (843170861) : SourceTask.Subject);
    str = str + StringTable.GetString(843170855);
    return str;
    }

  string FormatDueDate ()

  {
    // EmptyDate marks a task with no due date, and such a task adds no text to the line.
    if (SourceTask.DueDate == pTasks.State.EmptyDate)
      return string.Empty;
    string str;
    DateTime dateTime = SourceTask.DueDate;
    // The short date pattern of the current culture is used, so the text differs between devices.
    str = dateTime.ToShortDateString ();
    if (pTasks.State.Settings.ShowDueLabel)
      {
    str = pTasks.State.GuiText.DueDateText + StringTable.GetString(843170385) + str;
      }
    else
      {
    str = StringTable.GetString(843170845) + str + StringTable.GetString(843170837);
      }
    str = str + StringTable.GetString(843170855);
    return str;
    }

  string FormatStartDate ()

  {
    if (SourceTask.StartDate == pTasks.State.EmptyDate)
      return string.Empty;
    string str;
    DateTime dateTime = SourceTask.StartDate;
    str = dateTime.ToShortDateString ();
    if (pTasks.State.Settings.ShowStartLabel)
      {
    str = pTasks.State.GuiText.StartDateText + StringTable.GetString(843170385) + str;
      }
    else
      {
    str = StringTable.GetString(843170845) + str + StringTable.GetString(843170837);
      }
    str = str + StringTable.GetString(843170855);
    return str;
    }

  void DrawCheckBox (Rectangle rect, Graphics graphics)

  {
    // The checkbox image is read from a non-public instance field of the base item, looked up by
    // name, so that the current checked or unchecked picture can be drawn at a custom position.
    Image image = (Image)typeof (ManilaPanelCheckBoxItem).GetField (StringTable.GetString (843170872), BindingFlags.Instance | BindingFlags.NonPublic).GetValue (this);
    ImageAttributes imageAttr = new ImageAttributes ();
    // Magenta pixels in the image are treated as transparent, so the row background shows through
    // them.
    imageAttr.SetColorKey (Color.Magenta, Color.Magenta);
    // The box sits 10 scaled pixels in from the right edge and is centred vertically. For example,
    // a width of 480, a 32-pixel image and scale 1 give x = 438; a row height of 80 puts it 24
    // pixels below the row top.
    Rectangle rectangle = new Rectangle ((int)(rect.Width - image.Width - scale * 10f), rect.Y + (rect.Height - image.Height) / 2, image.Width, image.Height);
    graphics.DrawImage (image, rectangle, 0, 0, image.Width, image.Height, GraphicsUnit.Pixel, imageAttr);
    imageAttr.Dispose ();
    }

  void DrawImportanceIcon (Graphics graphics, Rectangle rect)

  {
    int iconX = (int)(scale * pTasks.State.Settings.ImportanceIconsOffsetX);
    int iconY = (int)((double)rect.Y + scale * pTasks.State.Settings.ImportanceIconsOffsetY);
    // Only High and Low importance have icons. Any other importance draws nothing. Icons are drawn
    // at their source size times scale.
    switch (SourceTask.Importance) {
    default:
      return;

    case Importance.High:
      graphics.DrawImage (ImageResources.GetIconHigh (), new Rectangle (iconX, iconY, (int)(ImageResources.GetIconHigh().Width * scale), (int)(ImageResources.GetIconHigh().Height * scale)), new Rectangle (0, 0, ImageResources.GetIconHigh().Width, ImageResources.GetIconHigh().Height), GraphicsUnit.Pixel);
      break;

    case Importance.Low:
      graphics.DrawImage (ImageResources.GetIconLow (), new Rectangle (iconX, iconY, (int)(ImageResources.GetIconLow().Width * scale), (int)(ImageResources.GetIconLow().Height * scale)), new Rectangle (0, 0, ImageResources.GetIconLow().Width, ImageResources.GetIconLow().Height), GraphicsUnit.Pixel);
      break;
      }
    }

  static void MarkComplete (Task task)

  {
    task.Complete = true;
    // Update writes the changed task back to the store before the list is rebuilt from it.
    task.Update ();
    pTasks.State.frmMain.RefreshTasks ();
    }

  public void ToggleComplete (object sender)

  {
    if (IsReadOnly)
      return;
    TaskListItem item = (TaskListItem)sender;
    if (item.IsUpdating)
      return;
    Task task = item.SourceTask;
    // A task that is already complete is marked complete again without any prompt.
    if (task.Complete) {
      MarkComplete (task);
      return;
      }
    // The prompt title is cut to 25 characters plus the suffix. Only the first button counts as
    // yes.
    ManilaMessageBoxHelper.Result result = MessageBoxes.ShowMessageBox (task.Subject.Length > 25 ? task.Subject.Substring (0, 25) + StringTable.GetString (843170861) : task.Subject, StringTable.GetString(843171073) + pTasks.State.GuiText.MarkCompleteQuestion, pTasks.State.GuiText.YesButtonText, pTasks.State.GuiText.NoButtonText);
    if (result == ManilaMessageBoxHelper.Result.Button1) {
      MarkComplete (task);
      return;
      }
    // When the user declines, the tick is removed again. The flag is set around the reset so that
    // the reset cannot restart this prompt.
    item.IsUpdating = true;
    item.Checked = false;
    item.IsUpdating = false;
    }

  /// <summary>
  /// Can only be called inside the class. It leaves SourceTask unset and runs none of the setup
  /// done by the public constructor.
  /// </summary>
  private TaskListItem ()
  {
  }
}
