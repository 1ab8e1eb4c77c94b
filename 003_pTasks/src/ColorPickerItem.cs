/*
 * A settings-list row that draws a colour swatch button at its right edge and, when the button is
 * tapped, opens a modal colour picker and keeps the chosen colour as its value. Render recomputes
 * the button rectangle on every draw, and the mouse handlers hit-test against it, so a tap is only
 * recognised once the row has been drawn. OnMouseDown records the press, and OnMouseUp opens the
 * picker and then clears it.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using ValtaTia.ManilaDotNetSDK;
using static ValtaTia.ManilaDotNetSDK.KListControl;

public sealed class ColorPickerItem : ManilaPanelItem, IKListItem, ISettingAccessor
{
    // Metodi
    public ColorPickerItem(Color val)
    {
        // Render and ShowPicker unbox an int, so the colour is stored as its ARGB int.
        this.SetValue(val.ToArgb());
        base.SecondaryText = string.Empty;
        // VGA screens draw at full size; other screens halve every offset and size used in Render.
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
        int buttonWidth = (int)(130.0 * this.scale);
        // The button sits relative to the right edge. At scale 0.5 in a 240-pixel row it is 65 by
        // 27 pixels (27.5 truncates) at x 170, 5 pixels below the row top.
        int buttonX = (int)((double)bounds.Width - 140.0 * this.scale);
        int buttonY = (int)((double)bounds.Y + 10.0 * this.scale);
        this.buttonBounds = new Rectangle(buttonX, buttonY, buttonWidth, buttonHeight);
        Color fillColor;
        if (this.isPressed)
        {
            fillColor = Color.Black;
        }
        else
        {
            fillColor = Color.FromArgb((int)this.GetValue());
        }
        graphics.DrawRectangle(Pens.Black, this.buttonBounds);
        using (SolidBrush brush = new SolidBrush(fillColor))
            graphics.FillRectangle(brush, this.buttonBounds);
    }

    // Campi
    private Rectangle buttonBounds;
    private double scale;
    private bool isPressed;

    // Metodi
    public void OnMouseDown(int Xpos, int Ypos, ref bool bubbleEvent)
    {
        // Taps outside the swatch go on to the list, so normal row selection still works.
        if (!this.buttonBounds.Contains(Xpos, Ypos))
        {
            bubbleEvent = true;
            return;
        }
        bubbleEvent = false;
        this.isPressed = true;
        base.Parent.Invalidate(this);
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
        ColorPickerForm picker = new ColorPickerForm(Color.FromArgb((int)this.GetValue()));
        picker.ShowDialog();
        // The value becomes whatever SelectedColor the form holds when the dialog closes.
        this.SetValue(picker.SelectedColor.ToArgb());
        picker.Dispose();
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
