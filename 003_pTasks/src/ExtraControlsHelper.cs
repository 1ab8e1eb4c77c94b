/*
 * Prepares a control for the shell's extra controls. It initialises them, then creates a
 * zero-sized window, of the class named by the string table, parented to the control's handle.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

public static class ExtraControlsHelper
{
    [DllImport("aygshell.dll")]
    private static extern int SHInitExtraControls();

    [DllImport("coredll.dll")]
    private static extern IntPtr CreateWindowEx(uint dwExStyle, string lpszClassName, string lpszWindowName, uint style, int x, int y, int nWidth, int nHeight, IntPtr hwndParent, IntPtr hMenu, IntPtr hInst, IntPtr pvParam);

    public static void InitExtraControl(Control control)
    {
        SHInitExtraControls();

        // Reading control.Handle creates the handle if it does not exist yet. Both native return
        // values are ignored.
        CreateWindowEx(
            0U,
            StringTable.GetString(843171929),
            string.Empty,
            1073741824U,
            0,
            0,
            0,
            0,
            control.Handle,
            IntPtr.Zero,
            IntPtr.Zero,
            IntPtr.Zero);
    }
}
