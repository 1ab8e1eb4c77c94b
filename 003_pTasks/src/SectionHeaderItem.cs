/*
 * A list row that draws a dim grey band with bold white title text to separate groups of settings.
 * InitializeStyle must run before Render, because Render uses the font, brushes and scale that it
 * sets.
 */
using System.Drawing;
using ValtaTia.ManilaDotNetSDK;
using static ValtaTia.ManilaDotNetSDK.KListControl;

public sealed class SectionHeaderItem : ManilaPanelItem, IKListItem
{
    // Metodi
    public void InitializeStyle()
    {
        this.headerFont = new Font(
            StringTable.GetString(843171316),
            7f,
            FontStyle.Bold);
        if (Common.ScreenIsVGA)
        {
            this.scale = 1f;
        }
        else
        {
            this.scale = 0.5f;
        }
        this.textBrush = new SolidBrush(Color.White);
        this.itemSelectedBrush = new SolidBrush(Color.DimGray);
        base.SecondaryText = string.Empty;
        base.Height = 30;
        base.ShowSeparator = true;
        base.SeparatorColor = Color.White;
    }

    public void Render(Graphics graphics, Rectangle bounds, bool isSelected)
    {
        // The band height ignores base.Height. At scale 0.5 the band is 15 pixels tall, with the
        // text 5 pixels in and 3.5 below its top.
        bounds.Height = (int)(30f * this.scale);
        graphics.FillRectangle(this.itemSelectedBrush, 0, bounds.Y, bounds.Width, bounds.Height);
        graphics.DrawString(base.MainText, this.headerFont, this.textBrush, this.scale * 10f, (float)bounds.Y + this.scale * 7f);
    }

    // Campi
    private Font headerFont;
    private SolidBrush textBrush;
    private SolidBrush itemSelectedBrush;
    private float scale;
}
