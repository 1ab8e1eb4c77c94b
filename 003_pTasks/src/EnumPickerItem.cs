using System;
using System.Drawing;
using ValtaTia.ManilaDotNetSDK;
using static ValtaTia.ManilaDotNetSDK.KListControl;

/// <summary>
/// Row that shows an enum value as a button on the right and opens a picker on tap; Options lists
/// the choices shown.
/// </summary>
public sealed class EnumPickerItem : ManilaPanelItem, IKListItem, ISettingAccessor
{
    // Metodi
    public EnumPickerItem()
    {
        base.SecondaryText = string.Empty;
        // Coordinates are laid out for VGA; on smaller screens every size is halved.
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
        int num = (int)(55.0 * (double)this.scale);
        int num2 = (int)(150.0 * (double)this.scale);
        // Button sits 160 units from the right edge and is 150 wide, leaving a 10-unit margin;
        // with scale 0.5 that becomes 80 and 75.
        int r = (int)((double)p_1.Width - 160.0 * (double)this.scale);
        int num3 = (int)((double)p_1.Y + 10.0 * (double)this.scale);
        this.buttonBounds = new Rectangle(r, num3, num2, num);
        Font font = new Font(
            StringTable.GetString(843171316),
            8f,
            FontStyle.Bold);
        Color color = (!this.isPressed) ? Color.DarkGray : Color.Black;
        Color color2 = (!this.isPressed) ? Color.Black : Color.White;
        p_0.DrawRectangle(Pens.Black, this.buttonBounds);
        using (SolidBrush brush = new SolidBrush(color))
            p_0.FillRectangle(brush, this.buttonBounds);
        TextPainter.DrawCenteredText(p_0, r, num2, this.value.ToString(), font, color2, (double)p_1.Y + 26.0 * (double)this.scale);
        font.Dispose();
    }

    // Campi
    private double scale;
    public string[] Options;
    private bool isPressed;
    private Rectangle buttonBounds;

    // Metodi
    public void OnMouseDown(int Xpos, int Ypos, ref bool p_1)
    {
        if (this.buttonBounds.Contains(Xpos, Ypos))
        {
            // The flag is false when the tap lands on the button, so the list does not treat it as
            // its own selection; it is true otherwise.
            p_1 = false;
            this.isPressed = true;
            base.Parent.Invalidate(this);
        }
        else
        {
            p_1 = true;
        }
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
        CategoryPickerForm2 picker = new CategoryPickerForm2(base.MainText, this.value.ToString(), this.Options);
        picker.ShowDialog();
        picker.Dispose();
        // The picker's chosen string is parsed back into the current value's own enum type,
        // ignoring case; value must already hold an enum before the picker opens.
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
