/*
 * Draws a settings row with two buttons at its right edge that step a numeric value up or down,
 * and shows the setting's description and current value as the secondary text. A press marks the
 * button and starts a one-shot timer; after 500 ms the timer begins stepping every 100 ms, and the
 * release stops the timer and applies one more step. Timer ticks run off the UI thread, so the
 * step methods marshal onto the parent control before changing the value and redrawing. The value
 * is read and written through the ISettingAccessor methods.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using ValtaTia.ManilaDotNetSDK;
using pTasks;

public sealed class CounterItem : ManilaPanelItem, KListControl.IKListItem, ISettingAccessor
{
    /// <summary>
    /// Shared by every CounterItem, so only one hold and one repeat timer are tracked at a time.
    /// OnMouseUp clears both whichever item was pressed.
    /// </summary>
    private static bool isMouseDown;
    private static System.Threading.Timer tmr;
    private readonly int buttonHeight;
    private readonly int buttonWidth;
    private readonly string description;
    private readonly double guiScale;
    private int increaseButtonX;
    private int decreaseButtonX;
    private int buttonYLocation;
    private bool increaseButtonPressed;
    private bool decreaseButtonPressed;
    private Rectangle increaseButton;
    private Rectangle decreaseButton;
    private double currentValue;
    private SettingNode _setting;

    public CounterItem(SettingNode setting)
    {
        // On non-VGA screens every size is halved. For example, the buttons become 30 by 27 pixels
        // instead of 60 by 55, since 27.5 is truncated by the int cast.
        if (ValtaTia.ManilaDotNetSDK.Common.ScreenIsVGA)
            guiScale = 1.0f;
        else
            guiScale = 0.5f;

        buttonHeight = (int)(55 * guiScale);
        buttonWidth = (int)(60 * guiScale);
        SetSetting(setting);
        SetValue(PropertyBindingHelper.GetMemberValue(setting));
        MainText = UiTranslator.TranslateText(setting.Title);
        SecondaryText = string.Empty;
        description = UiTranslator.TranslateText(GetSetting().Description);
    }

    private static System.Threading.TimerCallback tmrCallback = new System.Threading.TimerCallback(_tmr_Tick);

    public void Render(Graphics graphics, Rectangle bounds, bool isSelected)
    {

        // Rebuilt before base.Render so the base item draws the latest value.
        SecondaryText = description + StringTable.GetString(843170393) + State.GuiText.Value + StringTable.GetString(843170385) + currentValue;
        base.Render(graphics, bounds, isSelected);
        // The increase button sits left of the decrease button. At VGA with a 480-wide row,
        // increase spans x 340–400 and decrease spans x 410–470.
        increaseButtonX = (int)(bounds.Width - (140 * guiScale));
        decreaseButtonX = (int)(bounds.Width - (70 * guiScale));
        buttonYLocation = (int)(bounds.Y + (10 * guiScale));

        increaseButton = new Rectangle(increaseButtonX, buttonYLocation,
                                         buttonWidth, buttonHeight);

        decreaseButton = new Rectangle(decreaseButtonX, buttonYLocation,
                                               buttonWidth, buttonHeight);

        Font font = new Font(StringTable.GetString(843170410), 12, FontStyle.Bold);
        Color increaseButtonColour = (increaseButtonPressed) ? Color.Black : Color.DarkGray;
        Color decreaseButtonColour = (decreaseButtonPressed) ? Color.Black : Color.DarkGray;
        Color increaseTextColour = (increaseButtonPressed == false) ? Color.Black : Color.White;
        Color decreaseTextColour = (decreaseButtonPressed == false) ? Color.Black : Color.White;

        graphics.DrawRectangle(Pens.Black, increaseButton);
        graphics.DrawRectangle(Pens.Black, decreaseButton);

        using (SolidBrush brush = new SolidBrush(increaseButtonColour))
            graphics.FillRectangle(brush, increaseButton);
        using (SolidBrush brush = new SolidBrush(decreaseButtonColour))
            graphics.FillRectangle(brush, decreaseButton);

        TextPainter.DrawCenteredText(graphics, increaseButtonX, buttonWidth,
            StringTable.GetString(843170431), font, increaseTextColour, bounds.Y + (18 * guiScale));
        TextPainter.DrawCenteredText(graphics, decreaseButtonX, buttonWidth,
            StringTable.GetString(843170423), font, decreaseTextColour, bounds.Y + (18 * guiScale));
        font.Dispose();
    }

    public void OnMouseDown(int x, int y, ref bool bubbleEvent)
    {
        if (increaseButton.Contains(x, y))
        {
            bubbleEvent = false;
            increaseButtonPressed = true;
            // Only the increase button sets the held flag. The timer callback increases while it is
            // set, and decreases only while the decrease button is still pressed.
            isMouseDown = true;
            // Fires once after 500 ms; the Infinite period stops it repeating, and _tmr_Tick
            // schedules each further step itself.
            tmr = new System.Threading.Timer(tmrCallback, this, 500, System.Threading.Timeout.Infinite);
            Parent.Invalidate(this);
        }
        else if (decreaseButton.Contains(x, y))
        {
            bubbleEvent = false;
            decreaseButtonPressed = true;
            tmr = new System.Threading.Timer(tmrCallback, this, 500, System.Threading.Timeout.Infinite);
            Parent.Invalidate(this);
        }
        else
        {
            bubbleEvent = true;
        }
    }

    public void OnMouseUp(int x, int y, bool bubbleEvent)
    {
        isMouseDown = false;
        if (tmr != null)
        {
            try
            {
                // Any exception from stopping or disposing the timer is swallowed, so the release
                // below is still applied.
                tmr.Change(System.Threading.Timeout.Infinite, System.Threading.Timeout.Infinite);
                tmr.Dispose();
            }
            catch
            {
            }
        }
        // The release always applies one step. A quick tap therefore moves the value by exactly
        // one, and a hold adds one more to the steps the timer already made.
        if (increaseButtonPressed)
        {
            Increase();
            increaseButtonPressed = false;
        }
        if (decreaseButtonPressed)
        {
            Decrease();
            decreaseButtonPressed = false;
        }

        Parent.Invalidate(this);
    }

    public SettingNode GetSetting()
    {
        return _setting;
    }

    public void SetSetting(SettingNode setting)
    {
        _setting = setting;
    }

    public object GetValue()
    {
        return currentValue;
    }

    public void SetValue(object value)
    {
        // The value must be a boxed int or the unboxing cast throws. It is then kept as a double,
        // and GetValue returns it boxed as a double.
        currentValue = (int)value;
    }

    private static void _tmr_Tick(object state)
    {
        if (tmr != null)
            tmr.Dispose();
        // Runs on a thread-pool thread. The state argument carries the item that was pressed,
        // since the static timer fields hold no item.
        CounterItem item = (CounterItem)state;
        if (isMouseDown)
            item.Increase();
        else if (item.decreaseButtonPressed)
            item.Decrease();

        // Steps again after 100 ms for as long as either button is still pressed. Each timer
        // fires once, so none keeps running after the release.
        if (item.increaseButtonPressed || item.decreaseButtonPressed)
            tmr = new System.Threading.Timer(tmrCallback, state, 100, System.Threading.Timeout.Infinite);
    }

    private void Increase()
    {
        // Timer ticks arrive off the UI thread, so the call re-enters this method through Invoke,
        // where InvokeRequired is false and the step runs once.
        if (Parent.InvokeRequired)
        {
            Parent.Invoke(new MethodInvoker(Increase), new object[] { });
            return;
        }

        currentValue += 1.0f;
        Parent.Invalidate(this);
    }

    private void Decrease()
    {
        if (Parent.InvokeRequired)
        {
            Parent.Invoke(new MethodInvoker(Decrease), new object[] { });
            return;
        }
        currentValue -= 1.0f;
        Parent.Invalidate(this);
    }
}
