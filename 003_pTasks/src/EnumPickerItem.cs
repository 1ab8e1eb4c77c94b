/*
 * A settings-list row whose value is a boxed enum, shown as text on a grey button at its right
 * edge. Render recomputes the button rectangle that OnMouseDown hit-tests. While pressed, the
 * button turns black with white text. On release, CategoryPickerForm2 opens with the row title,
 * the current name and Options. The name the form leaves in its static SelectedValue is parsed
 * back into the same enum type.
 */
using System;
using System.Drawing;
using ValtaTia.ManilaDotNetSDK;
using static ValtaTia.ManilaDotNetSDK.KListControl;

public sealed class EnumPickerItem : ManilaPanelItem, IKListItem, ISettingAccessor
{
    // Metodi
    public EnumPickerItem()
    {
        base.SecondaryText = string.Empty;
        if (Common.ScreenIsVGA)
        {
            this.scale = 1.0;
            return;
        }
        this.scale = 0.5;
    }

    public void Render(Graphics graphics, Rectangle bounds, bool isSelected)
    {
        base.Render(graphics, bounds, isSelected);
        int buttonHeight = (int)(55.0 * this.scale);
        int buttonWidth = (int)(150.0 * this.scale);
        // At scale 0.5 the button is 75 by 27 pixels, starting 80 pixels left of the row's right
        // edge and 5 below its top. The text is centred 13 pixels below the top.
        int buttonX = (int)((double)bounds.Width - 160.0 * this.scale);
        int buttonY = (int)((double)bounds.Y + 10.0 * this.scale);
        this.buttonBounds = new Rectangle(buttonX, buttonY, buttonWidth, buttonHeight);
        // The font is created on every draw and disposed at the end of Render.
        Font font = new Font(
            StringTable.GetString(843171316),
            8f,
            FontStyle.Bold);
        Color buttonColor = (!this.isPressed) ? Color.DarkGray : Color.Black;
        Color textColor = (!this.isPressed) ? Color.Black : Color.White;
        graphics.DrawRectangle(Pens.Black, this.buttonBounds);
        using (SolidBrush brush = new SolidBrush(buttonColor))
            graphics.FillRectangle(brush, this.buttonBounds);
        TextPainter.DrawCenteredText(graphics, buttonX, buttonWidth, this.value.ToString(), font, textColor, (double)bounds.Y + 26.0 * this.scale);
        font.Dispose();
    }

    // Campi
    private double scale;
    /// <summary>
    /// These are the option names handed to the picker form. Render and ShowPicker call ToString on
    /// the value, so it must be set before the row is drawn.
    /// </summary>
    public string[] Options;
    private bool isPressed;
    private Rectangle buttonBounds;

    // Metodi
    public void OnMouseDown(int Xpos, int Ypos, ref bool bubbleEvent)
    {
        if (this.buttonBounds.Contains(Xpos, Ypos))
        {
            bubbleEvent = false;
            this.isPressed = true;
            base.Parent.Invalidate(this);
        }
        else
        {
            bubbleEvent = true;
        }
    }

    public void OnMouseUp(int Xpos, int Ypos, bool isSamePoint)
    {
        if (this.isPressed)
        {
            this.ShowPicker();
            this.isPressed = false;
        }
        base.Parent.Invalidate(this);
    }

    private void ShowPicker()
    {
        CategoryPickerForm2 picker = new CategoryPickerForm2(base.MainText, this.value.ToString(), this.Options);
        picker.ShowDialog();
        picker.Dispose();
        // Parsing ignores case, and Enum.Parse throws if the name is not a member of the enum.
        this.value = Enum.Parse(this.value.GetType(), CategoryPickerForm2.SelectedValue, true);
        base.Parent.Invalidate(this);
    }

    private SettingNode setting;
    public SettingNode GetSetting()
    {
        return this.setting;
    }

    public void AssignSetting(SettingNode value)
    {
        this.setting = value;
    }

    private object value;

    public object GetValue()
    {
        return this.value;
    }
    public void SetValue(object value)
    {
        this.value = value;
    }
}
