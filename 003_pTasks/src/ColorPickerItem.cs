using System;
using System.Drawing;
using System.Windows.Forms;
using ValtaTia.ManilaDotNetSDK;
using static ValtaTia.ManilaDotNetSDK.KListControl;

/// <summary>
/// Row that shows a colour swatch button and opens a colour picker on tap.
/// </summary>
public sealed class ColorPickerItem : ManilaPanelItem, IKListItem, ISettingAccessor
{
    // Metodi
    public ColorPickerItem(Color val)
    {
        // Render and ShowPicker unbox an int, so the colour is stored as its ARGB int.
        this.SetValue(val.ToArgb());
        base.SecondaryText = string.Empty;
        if (Common.ScreenIsVGA)
        {
            this.scale = 1.0;
            return;
        }
        this.scale = 0.5;
    }

    public void Render(Graphics p_0, Rectangle p_1, bool p_2)
    {
        base.Render(p_0, p_1, p_2);
        int num = (int)(55.0 * this.scale);
        int num2 = (int)(130.0 * this.scale);
        // Button sits 140 units from the right edge and is 130 wide, e.g. 70 and 65 at half scale.
        int r = (int)((double)p_1.Width - 140.0 * this.scale);
        int num3 = (int)((double)p_1.Y + 10.0 * this.scale);
        this.buttonBounds = new Rectangle(r, num3, num2, num);
        Color color;
        if (this.isPressed)
        {
            color = Color.Black;
        }
        else
        {
            // The value is held as an ARGB int in an object; any other boxed type fails this cast
            // at render time.
            color = Color.FromArgb((int)this.GetValue());
        }
        p_0.DrawRectangle(Pens.Black, this.buttonBounds);
        using (SolidBrush brush = new SolidBrush(color))
            p_0.FillRectangle(brush, this.buttonBounds);
    }

    // Campi
    private Rectangle buttonBounds;
    private double scale;
    private bool isPressed;

    // Metodi
    public void OnMouseDown(int Xpos, int Ypos, ref bool p_1)
    {
        if (!this.buttonBounds.Contains(Xpos, Ypos))
        {
            p_1 = true;
            return;
        }
        p_1 = false;
        this.isPressed = true;
        base.Parent.Invalidate(this);
    }

    public void OnMouseUp(int Xpos, int Ypos, bool p_2)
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
        ColorPickerForm win = new ColorPickerForm(Color.FromArgb((int)this.GetValue()));
        win.ShowDialog();
        // The ARGB int of the picker's selection is stored, keeping the int representation.
        this.SetValue(win.SelectedColor.ToArgb());
        win.Dispose();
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
