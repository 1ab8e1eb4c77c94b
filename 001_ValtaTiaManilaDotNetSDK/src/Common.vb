''' <summary>
''' Facts about the screen the program runs on. The controls lay out their drawing in VGA
''' coordinates, which are double the QVGA ones.
''' </summary>
Public NotInheritable Class Common
    Public Shared ReadOnly Property ScreenWidth() As Integer
        Get
            Return Screen.PrimaryScreen.Bounds.Width
        End Get
    End Property

    Public Shared ReadOnly Property ScreenHeight() As Integer
        Get
            Return Screen.PrimaryScreen.Bounds.Height
        End Get
    End Property

    ''' <summary>
    ''' VGA screens are at least 480 pixels both ways (480x640, 640x480, 480x800); QVGA ones, such as
    ''' 240x320 or 480x320, are not.
    ''' </summary>
    Public Shared ReadOnly Property ScreenIsVGA() As Boolean
        Get
            Return Math.Min(ScreenWidth, ScreenHeight) >= 480
        End Get
    End Property

    Public Shared Function GetButtonsManilaFont(ByVal size As Single) As Font
        Return New Font("Helvetica Neue OTS", size, FontStyle.Regular)
    End Function
End Class
