''' <summary>
''' A non-clickable header row for KListControl that stretches a separator image, chosen by screen
''' size, over its bounds and draws a caption vertically centred on it. Height is fixed in the
''' constructor at 32 on VGA and 16 on QVGA, and its setter throws. Mouse down lets the list scroll
''' and mouse up does nothing. Changing Text or Font asks the parent to repaint this row.
''' </summary>
Public Class ManilaPanelSeparatorItem
    Implements KListControl.IKListItem

    Dim _Bounds As Rectangle = Nothing
    ''' <summary>
    ''' The initial 32 is always overwritten by the constructor according to screen density.
    ''' </summary>
    Dim _h As Integer = 32
    Public Sub New()
        If Common.ScreenIsVGA Then
            _h = 32
        Else
            _h = 16
        End If
    End Sub
    Public Property Bounds() As Rectangle Implements ValtaTia.ManilaDotNetSDK.KListControl.IKListItem.Bounds
        Get
            Return _Bounds
        End Get
        Set(ByVal value As Rectangle)
            _Bounds = value
        End Set
    End Property

    Public Property Height() As Integer Implements ValtaTia.ManilaDotNetSDK.KListControl.IKListItem.Height
        Get
            Return _h
        End Get
        Set(ByVal value As Integer)
            ' Throws for every assigned value, including the current one, so the list must only
            ' read this property.
            Throw New Exception("This value is fixed. 32 for VGA and 16 for QVGA.")
        End Set
    End Property

    Public Sub OnMouseDown(ByVal X As Integer, ByVal Y As Integer, ByRef DoScroll As Boolean) Implements ValtaTia.ManilaDotNetSDK.KListControl.IKListItem.OnMouseDown
        DoScroll = True
    End Sub

    Public Sub OnMouseUp(ByVal X As Integer, ByVal Y As Integer, ByVal IsSamePoint As Boolean) Implements ValtaTia.ManilaDotNetSDK.KListControl.IKListItem.OnMouseUp
    End Sub

    Dim Par As KListControl
    Public Property Parent() As ValtaTia.ManilaDotNetSDK.KListControl Implements ValtaTia.ManilaDotNetSDK.KListControl.IKListItem.Parent
        Get
            Return Par
        End Get
        Set(ByVal value As ValtaTia.ManilaDotNetSDK.KListControl)
            Par = value
        End Set
    End Property


    ''' <summary>
    ''' Each row gets its own font from Common.GetButtonsManilaFont when it is created.
    ''' </summary>
    Dim fnt As Font = Common.GetButtonsManilaFont(10)
    Public Property Font() As Font
        Get
            Return fnt
        End Get
        Set(ByVal value As Font)
            fnt = value
            If Not Par Is Nothing Then Par.Invalidate(Me)
        End Set
    End Property

    Public Sub Render(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal isPressed As Boolean) Implements ValtaTia.ManilaDotNetSDK.KListControl.IKListItem.Render
        ' Draw small line
        Dim i As System.Drawing.Image
        ' A 480-wide screen at most 320 tall takes the QVGA image. Widths not listed fall back to
        ' the 640 image.
        If Common.ScreenWidth = 480 Then
            If Common.ScreenHeight <= 320 Then
                i = My.Resources.ImagesSeparator.Sep_480_qvga
            Else
                i = My.Resources.ImagesSeparator.Sep_480_vga
            End If
        ElseIf Common.ScreenWidth = 640 Then
            i = My.Resources.ImagesSeparator.Sep_640_vga
        ElseIf Common.ScreenWidth = 800 Then
            i = My.Resources.ImagesSeparator.Sep_800_vga
        ElseIf Common.ScreenWidth = 240 Then
            i = My.Resources.ImagesSeparator.Sep_240_qvga
        ElseIf Common.ScreenWidth = 320 Then
            i = My.Resources.ImagesSeparator.Sep_320_qvga
        Else 'Wrong choice => View Descktop
            i = My.Resources.ImagesSeparator.Sep_640_vga
        End If
        ' The whole source image is stretched to fill the row's bounds.
        g.DrawImage(i, bounds, New Rectangle(0, 0, i.Width, i.Height), GraphicsUnit.Pixel)

        Dim s As SizeF = g.MeasureString(_Text, fnt)
        ' Centres the caption vertically. A 32-high row with text 14 high gives y = 16 - 7 = 9,
        ' drawn at bounds.Y + 9.
        Dim y As Single = bounds.Height / 2 - s.Height / 2
        ' The caption x is 10 on both densities.
        g.DrawString(_Text, fnt, Brushes.Black, 10, y + bounds.Y)
    End Sub

    Dim _yIndex As Integer = 0
    Public Property YIndex() As Integer Implements KListControl.IKListItem.YIndex
        Get
            Return _yIndex
        End Get
        Set(ByVal value As Integer)
            _yIndex = value
        End Set
    End Property


    Dim _Text As String = "Separator"
    Public Property Text() As String
        Get
            Return _Text
        End Get
        Set(ByVal value As String)
            If value <> _Text Then
                _Text = value
                If Not Par Is Nothing Then Par.Invalidate(Me)
            End If
        End Set
    End Property
End Class
