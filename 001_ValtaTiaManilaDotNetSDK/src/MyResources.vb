Namespace My.Resources

    ''' <summary>
    ''' The SDK's art is not part of this source: every image is a blank placeholder of the size that
    ''' the drawing code expects (VGA art is double the QVGA size).
    ''' </summary>
    Friend Module Placeholder
        ''' <summary>
        ''' Fills the bitmap with one opaque colour. The size still matters because the drawing code
        ''' lays out from it, for example ManilaCheckBox starts its text at img.Width + 4, which is
        ''' 45 on VGA and 25 on QVGA.
        ''' </summary>
        Function Blank(ByVal width As Integer, ByVal height As Integer) As Bitmap
            Dim image As New Bitmap(width, height)
            ' The Graphics is disposed before returning, but the Bitmap goes to the caller and is
            ' kept.
            Using g As Graphics = Graphics.FromImage(image)
                g.Clear(Color.Silver)
            End Using
            Return image
        End Function
    End Module

    ''' <summary>
    ''' Each switch state has a VGA image of 90x59 and a QVGA image of 45x30, and ControlTests
    ''' expects a switch's Size to equal one of these.
    ''' </summary>
    Friend Class ImagesOnOffSwitch
        ''' <summary>
        ''' A Shared ReadOnly auto-property initializer runs once, when the class is first used, so
        ''' every read gets the same Bitmap instance. The tests' Assert.NotSame checks rely on each
        ''' property holding its own instance.
        ''' </summary>
        Public Shared ReadOnly Property btn_Enabled_Off As Bitmap = Blank(90, 59)
        Public Shared ReadOnly Property btn_enabled_on As Bitmap = Blank(90, 59)
        Public Shared ReadOnly Property btn_disabling As Bitmap = Blank(90, 59)
        Public Shared ReadOnly Property btn_enabling As Bitmap = Blank(90, 59)
        Public Shared ReadOnly Property btn_disabled_off As Bitmap = Blank(90, 59)
        Public Shared ReadOnly Property btn_disabled_on As Bitmap = Blank(90, 59)
        Public Shared ReadOnly Property btn_enabled_pressedon As Bitmap = Blank(90, 59)
        Public Shared ReadOnly Property btn_enabled_pressedOff As Bitmap = Blank(90, 59)
        Public Shared ReadOnly Property btn_Enabled_Off_qvga As Bitmap = Blank(45, 30)
        Public Shared ReadOnly Property btn_enabled_on_qvga As Bitmap = Blank(45, 30)
        Public Shared ReadOnly Property btn_disabling_qvga As Bitmap = Blank(45, 30)
        Public Shared ReadOnly Property btn_enabling_qvga As Bitmap = Blank(45, 30)
        Public Shared ReadOnly Property btn_disabled_off_qvga As Bitmap = Blank(45, 30)
        Public Shared ReadOnly Property btn_disabled_on_qvga As Bitmap = Blank(45, 30)
        Public Shared ReadOnly Property btn_enabled_pressedon_qvga As Bitmap = Blank(45, 30)
        Public Shared ReadOnly Property btn_enabled_pressedOff_qvga As Bitmap = Blank(45, 30)
    End Class

    ''' <summary>
    ''' ManilaCheckBox chooses among these four pairs by ScreenIsVGA, Enabled and Checked. The QVGA
    ''' art (21x17) is half the VGA art (41x34), rounded.
    ''' </summary>
    Friend Class ImagesCheckBox
        Public Shared ReadOnly Property CS_Chked As Bitmap = Blank(41, 34)
        Public Shared ReadOnly Property CS_UnChked As Bitmap = Blank(41, 34)
        Public Shared ReadOnly Property CS_GrayChked As Bitmap = Blank(41, 34)
        Public Shared ReadOnly Property CS_GrayUnChked As Bitmap = Blank(41, 34)
        Public Shared ReadOnly Property CS_Chked_qvga As Bitmap = Blank(21, 17)
        Public Shared ReadOnly Property CS_UnChked_qvga As Bitmap = Blank(21, 17)
        Public Shared ReadOnly Property CS_GrayChked_qvga As Bitmap = Blank(21, 17)
        Public Shared ReadOnly Property CS_GrayUnChked_qvga As Bitmap = Blank(21, 17)
    End Class

    ''' <summary>
    ''' There is one image per screen width: 240, 320 and 480 at 16 high for QVGA, and 480, 640 and
    ''' 800 at 32 high for VGA. These are the widths of the screens listed in Common.ScreenIsVGA.
    ''' </summary>
    Friend Class ImagesSeparator
        Public Shared ReadOnly Property Sep_240_qvga As Bitmap = Blank(240, 16)
        Public Shared ReadOnly Property Sep_320_qvga As Bitmap = Blank(320, 16)
        Public Shared ReadOnly Property Sep_480_qvga As Bitmap = Blank(480, 16)
        Public Shared ReadOnly Property Sep_480_vga As Bitmap = Blank(480, 32)
        Public Shared ReadOnly Property Sep_640_vga As Bitmap = Blank(640, 32)
        Public Shared ReadOnly Property Sep_800_vga As Bitmap = Blank(800, 32)
    End Class

    ''' <summary>
    ''' There is only one size, used on both screen kinds. The tests set their own FullIMG and
    ''' EMPTYIMG instead.
    ''' </summary>
    Friend Class ImagesProgressBar
        Public Shared ReadOnly Property CS_PG_Full As Bitmap = Blank(347, 19)
        Public Shared ReadOnly Property CS_PG_Empty As Bitmap = Blank(347, 19)
    End Class

    ''' <summary>
    ''' This art has the VGA size only, which is the 150x55 the example gives its button on VGA.
    ''' </summary>
    Friend Class ImagesButton
        Public Shared ReadOnly Property ses_btn_retry_nor As Bitmap = Blank(150, 55)
        Public Shared ReadOnly Property ses_btn_retry_down As Bitmap = Blank(150, 55)
    End Class

    Friend Class ImagesManilaTabControl
        Public Shared ReadOnly Property SliderBack As Bitmap = Blank(28, 72)
    End Class

End Namespace
