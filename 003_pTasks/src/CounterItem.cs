using System;
using System.Windows.Forms;
using System.Drawing;
using ValtaTia.ManilaDotNetSDK;
using pTasks;

/// <summary>
/// A settings row with two buttons that step a numeric value up or down, repeating while held.
/// </summary>
public sealed class CounterItem : ManilaPanelItem, KListControl.IKListItem, ISettingAccessor
{
    /// <summary>
    /// The timer and the held flag are static, so one repeat runs at a time across all rows.
    /// </summary>
    private static bool isMouseDown;
    private static System.Threading.Timer tmr;
    private readonly int buttonHeight;
    private readonly int buttonWidth;
    private readonly string taskIdentity;
    private readonly double guiScale;
    private int toggleDoneButtonX;
    private int sendToPrimaTodayButtonX;
    private int buttonYLocation;
    private bool toggleDoneButtonPressed;
    private bool sendToPrimaTodayButtonPressed;
    private Rectangle toggleDoneButton;
    private Rectangle sendToPrimaTodayButton;
    private double task;
    private SettingNode _task;

    public CounterItem(SettingNode task)
    {
        // Sizes are given in VGA pixels and halved on lower-resolution screens, e.g. 55 * 0.5
        // gives a button height of 27.
        if (ValtaTia.ManilaDotNetSDK.Common.ScreenIsVGA)
            guiScale = 1.0f;
        else
            guiScale = 0.5f;

        buttonHeight = (int)(55 * guiScale);
        buttonWidth = (int)(60 * guiScale);
        SetSetting(task);
        // SetValue casts to int, so the bound member must be a boxed int or the cast throws.
        SetValue(PropertyBindingHelper.GetMemberValue(task));
        MainText = UiTranslator.TranslateText(task.Title);
        SecondaryText = string.Empty;
        taskIdentity = UiTranslator.TranslateText(GetSetting().Description);
    }

    private static System.Threading.TimerCallback tmrCallback = new System.Threading.TimerCallback(_tmr_Tick);

    public void Render(Graphics graphics, Rectangle bounds, bool isSelected)
    {

        // The secondary text is rebuilt on every paint so it always shows the current value.
        SecondaryText = taskIdentity + StringTable.GetString(843170393) + State.GuiText.Value + StringTable.GetString(843170385) + task;
        base.Render(graphics, bounds, isSelected);
        // Buttons sit at fixed offsets from the right edge. With guiScale 1 and width 480 they
        // start at x 340 and 410, each 60 wide.
        toggleDoneButtonX = (int)(bounds.Width - (140 * guiScale));
        sendToPrimaTodayButtonX = (int)(bounds.Width - (70 * guiScale));
        buttonYLocation = (int)(bounds.Y + (10 * guiScale));

        toggleDoneButton = new Rectangle(toggleDoneButtonX, buttonYLocation,
                                         buttonWidth, buttonHeight);

        sendToPrimaTodayButton = new Rectangle(sendToPrimaTodayButtonX, buttonYLocation,
                                               buttonWidth, buttonHeight);

        Font font = new Font(StringTable.GetString(843170410), 12, FontStyle.Bold);
        Color toggleDoneButtonColour = (toggleDoneButtonPressed) ? Color.Black : Color.DarkGray;
        Color sendToPrimaTodayButtonColour = (sendToPrimaTodayButtonPressed) ? Color.Black : Color.DarkGray;
        Color toggleDoneTextColour = (toggleDoneButtonPressed == false) ? Color.Black : Color.White;
        Color sendToPrimaTextColour = (sendToPrimaTodayButtonPressed == false) ? Color.Black : Color.White;

        graphics.DrawRectangle(Pens.Black, toggleDoneButton);
        graphics.DrawRectangle(Pens.Black, sendToPrimaTodayButton);

        using (SolidBrush brush = new SolidBrush(toggleDoneButtonColour))
            graphics.FillRectangle(brush, toggleDoneButton);
        using (SolidBrush brush = new SolidBrush(sendToPrimaTodayButtonColour))
            graphics.FillRectangle(brush, sendToPrimaTodayButton);

        TextPainter.DrawCenteredText(graphics, toggleDoneButtonX, buttonWidth,
            StringTable.GetString(843170431), font, toggleDoneTextColour, bounds.Y + (18 * guiScale));
        TextPainter.DrawCenteredText(graphics, sendToPrimaTodayButtonX, buttonWidth,
            StringTable.GetString(843170423), font, sendToPrimaTextColour, bounds.Y + (18 * guiScale));
        font.Dispose();
    }

    /// <summary>
    /// Taps on either button are consumed. Any other tap bubbles to the list.
    /// </summary>
    public void OnMouseDown(int x, int y, ref bool bubbleEvent)
    {
        if (toggleDoneButton.Contains(x, y))
        {
            bubbleEvent = false;
            toggleDoneButtonPressed = true;
            // Only the increase button sets the held flag. The timer callback increases while it is
            // set, and decreases only while the decrease button is still pressed.
            isMouseDown = true;
            // Holding for 500 ms starts repeating. A shorter tap is handled once in OnMouseUp.
            tmr = new System.Threading.Timer(tmrCallback, this, 500, System.Threading.Timeout.Infinite);
            Parent.Invalidate(this);
        }
        else if (sendToPrimaTodayButton.Contains(x, y))
        {
            bubbleEvent = false;
            sendToPrimaTodayButtonPressed = true;
            tmr = new System.Threading.Timer(tmrCallback, this, 500, System.Threading.Timeout.Infinite);
            Parent.Invalidate(this);
        }
        else
        {
            bubbleEvent = true;
        }
    }

    /// <summary>
    /// On release the repeat timer is stopped, and a pressed button applies one more step before
    /// its flag is cleared.
    /// </summary>
    public void OnMouseUp(int x, int y, bool bubbleEvent)
    {
        isMouseDown = false;
        if (tmr != null)
        {
            // Disposing a timer whose callback may be running can throw, so errors here are
            // ignored.
            try
            {
                tmr.Change(System.Threading.Timeout.Infinite, System.Threading.Timeout.Infinite);
                tmr.Dispose();
            }
            catch
            {
            }
        }
        if (toggleDoneButtonPressed)
        {
            ManualDone_Click();
            toggleDoneButtonPressed = false;
        }
        if (sendToPrimaTodayButtonPressed)
        {
            ManualSendToday_Click();
            sendToPrimaTodayButtonPressed = false;
        }

        Parent.Invalidate(this);
    }

    public SettingNode GetSetting()
    {
        return _task;
    }

    public void SetSetting(SettingNode setting)
    {
        _task = setting;
    }

    public object GetValue()
    {
        return task;
    }

    public void SetValue(object value)
    {
        task = (int)value;
    }

    /// <summary>
    /// Runs on a thread-pool thread. The step methods marshal to the UI thread through Invoke.
    /// </summary>
    private static void _tmr_Tick(object state)
    {
        if (tmr != null)
            tmr.Dispose();
        CounterItem ult = (CounterItem)state;
        if (isMouseDown)
            ult.ManualDone_Click();
        else if (ult.sendToPrimaTodayButtonPressed)
            ult.ManualSendToday_Click();

        // Steps again after 100 ms for as long as either button is still pressed. Each timer
        // fires once, so none keeps running after the release.
        if (ult.toggleDoneButtonPressed || ult.sendToPrimaTodayButtonPressed)
            tmr = new System.Threading.Timer(tmrCallback, state, 100, System.Threading.Timeout.Infinite);
    }

    private delegate void InvokeAction();

    /// <summary>
    /// Adds one to the value. A call from off the UI thread is re-posted through Invoke and
    /// returns.
    /// </summary>
    private void ManualDone_Click()
    {
        if (Parent.InvokeRequired)
        {
            Parent.Invoke(new InvokeAction(ManualDone_Click), new object[] { });
            return;
        }

        task += 1.0f;
        Parent.Invalidate(this); ;
    }

    /// <summary>
    /// Subtracts one. There is no lower or upper bound.
    /// </summary>
    private void ManualSendToday_Click()
    {
        if (Parent.InvokeRequired)
        {
            Parent.Invoke(new InvokeAction(ManualSendToday_Click), new object[] { });
            return;
        }
        task -= 1.0f;
        Parent.Invalidate(this);
    }
}
