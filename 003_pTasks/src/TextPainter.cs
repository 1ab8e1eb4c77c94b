/*
 * Draws text centred horizontally in a span starting at x, with y as the top of the text.
 */
using System.Drawing;

public static class TextPainter
{
    public static void DrawCenteredText(Graphics graphics, int x, int width, string text, Font font, Color foreColor, double y)
    {
        // For example, x 340, width 60 and text measuring 20 draws at 360.
        using (SolidBrush brush = new SolidBrush(foreColor))
            graphics.DrawString(text, font, brush,
                x + (width - graphics.MeasureString(text, font).Width) / 2,
                (float)y);
    }
}
