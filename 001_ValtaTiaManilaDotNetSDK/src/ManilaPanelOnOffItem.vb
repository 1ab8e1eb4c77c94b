' A list row like the plain panel item, with an on/off switch image drawn at the right edge.
' SetStatusCore picks the switch image from the status, Enabled and screen density, and the
' constructor takes SwitchSize from the first image it loads. Render records the row's top (Fy)
' and the switch's centring offset (diff), and both mouse handlers rebuild the switch's hit
' rectangle from them, so taps only reach the switch after a render. Mouse down on the switch
' shows a pressed image and blocks scrolling. Mouse up on it flips CurrentStatus between On and
' Off, which reloads the image and raises StatusChanged, while mouse up elsewhere restores the
' image and raises OnClick for a still tap.
Imports System.Drawing
Imports System.Windows.Forms

Public Class ManilaPanelOnOffItem
    Implements KListControl.IKListItem
    Implements IDisposable
    ''' <summary>
    ''' The image currently drawn for the switch. SetStatusCore replaces it for each status, and
    ''' OnMouseDown replaces it with a pressed image.
    ''' </summary>
    Private SwitchImage As System.Drawing.Image

    ''' <summary>
    ''' On is the zero member, so a new row starts On. TurningOn and TurningOff only arise by
    ''' assigning CurrentStatus, and taps are ignored in either.
    ''' </summary>
    Public Enum Status As Integer
        [On]
        Off
        TurningOn
        TurningOff
    End Enum

    Dim Rect As Rectangle
    Dim Par As KListControl
    Dim alr As Boolean

    Public Property Bounds() As Rectangle Implements KListControl.IKListItem.Bounds
        Get
            Return Rect
        End Get
        Set(ByVal value As Rectangle)
            Rect = value
        End Set
    End Property

    Public Property Parent() As ValtaTia.ManilaDotNetSDK.KListControl Implements ValtaTia.ManilaDotNetSDK.KListControl.IKListItem.Parent
        Get
            Return Par
        End Get
        Set(ByVal value As ValtaTia.ManilaDotNetSDK.KListControl)
            Par = value
        End Set
    End Property

    Dim _showSeparator As Boolean
    Public Property ShowSeparator() As Boolean
        Get
            Return _showSeparator
        End Get
        Set(ByVal value As Boolean)
            _showSeparator = value
            If Not Par Is Nothing Then Par.Invalidate(Me)
        End Set
    End Property

    Dim _separatorColor As Color
    Public Property SeparatorColor() As Color
        Get
            Return _separatorColor
        End Get
        Set(ByVal value As Color)
            _separatorColor = value
            If Not Par Is Nothing Then Par.Invalidate(Me)
        End Set
    End Property

    Dim diff As Integer
    Dim diff2 As Integer
    ''' <summary>
    ''' Read once in New from the first loaded image and never updated, so later images are drawn
    ''' and hit-tested with that size.
    ''' </summary>
    Dim SwitchSize As Size

    ''' <summary>
    ''' A new row is enabled and shows the switch of its starting status, whose size SwitchSize takes.
    ''' </summary>
    Public Sub New()
        ' Must come before SetStatusCore, which reads Enabled to choose between enabled and
        ' disabled images.
        _enabled = True
        ' _status is still On here, so this loads the On image for the current density.
        SetStatusCore(_status)
        ' Must follow SetStatusCore, which has just assigned SwitchImage.
        SwitchSize = SwitchImage.Size
    End Sub
    ''' <summary>
    ''' Top Y of the row at the last render; the mouse handlers use it to place the switch's hit
    ''' rectangle.
    ''' </summary>
    Private Fy As Integer
    Public Sub Render(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal isPressed As Boolean) Implements KListControl.IKListItem.Render

        Fy = bounds.Y

        ' Centring offset for the switch, cached after the first nonzero result. For example, row
        ' height 80 and switch height 40 give 40 - 20 = 20.
        If diff = 0 Then diff = bounds.Height / 2 - SwitchSize.Height / 2

        If Not img Is Nothing Then
            If diff2 = 0 Then diff2 = bounds.Height / 2 - img.Height / 2
            If Common.ScreenIsVGA Then
                g.DrawImage(img, 10, bounds.Y + diff2)
            Else
                g.DrawImage(img, 5, bounds.Y + diff2)
            End If
        End If

        Dim sy As Integer = bounds.Y
        If _showSeparator Then
            Using p As New Pen(_separatorColor)
                g.DrawLine(p, 0, sy, Par.Width, sy)
            End Using
        End If

        Dim F, SF As Font
        F = New Font("Helvetica Neue OTS", 9, FontStyle.Regular)
        SF = New Font("Helvetica Neue OTS", 7, FontStyle.Regular)

        If Common.ScreenIsVGA = True Then
            g.DrawString(_mainText, F, Brushes.Black, 70, sy + 14)
            g.DrawString(_secondaryText, SF, Brushes.Black, 70, sy + 42)
            ' The switch is right-aligned with a 16 px margin on VGA and 8 px on QVGA. With parent
            ' width 480 and switch width 74, it is drawn at x 390.
            g.DrawImage(SwitchImage, Par.Width - 16 - SwitchSize.Width, bounds.Y + diff)
        Else ' QVGA
            g.DrawString(_mainText, F, Brushes.Black, 35, sy + 7)
            g.DrawString(_secondaryText, SF, Brushes.Black, 35, sy + 20)
            g.DrawImage(SwitchImage, Par.Width - 8 - SwitchSize.Width, bounds.Y + diff)
        End If
        F.Dispose()
        SF.Dispose()

    End Sub

    Public Event StatusChanged(ByVal Status As ManilaOnOffSwitch.Status)

    ''' <summary>
    ''' Raises StatusChanged with the given value without changing CurrentStatus or the image.
    ''' </summary>
    Public Sub Notify(ByVal Stat As Status)
        RaiseEvent StatusChanged(Stat)
    End Sub

    Dim _mainText, _secondaryText As String
    Public Property MainText() As String
        Get
            Return _mainText
        End Get
        Set(ByVal value As String)
            If value <> _mainText Then
                _mainText = value
                If Not Par Is Nothing Then Par.Invalidate(Me)
            End If
        End Set
    End Property
    Public Property SecondaryText() As String
        Get
            Return _secondaryText
        End Get
        Set(ByVal value As String)
            If value <> _secondaryText Then
                _secondaryText = value
                ' Unlike MainText, this repaints the whole parent rather than only this item.
                If Not Par Is Nothing Then Par.Invalidate
            End If
        End Set
    End Property

    Dim Sel As Boolean

    Dim img As System.Drawing.Image
    Public Property Image() As System.Drawing.Image
        Get
            Return img
        End Get
        Set(ByVal value As System.Drawing.Image)
            img = value
        End Set
    End Property

#Region "IDisposable Support"
    Private _yIndex As Integer
    Private disposedValue As Boolean
    Private _enabled As Boolean

    Property YIndex() As Integer Implements KListControl.IKListItem.YIndex
        Get
            Return _yIndex
        End Get
        Set(ByVal value As Integer)
            _yIndex = value
        End Set
    End Property

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

#End Region

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Changing this does not reload the image. The new look appears the next time SetStatusCore
    ''' runs, on a status change or on a mouse-up outside the switch.
    ''' </summary>
    Public Property Enabled() As Boolean
        Get
            Return _enabled
        End Get
        Set(ByVal value As Boolean)
            _enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Chooses the switch image from density, Enabled and Stat, then asks the parent to repaint
    ''' this row. It does not change _status. In disabled rows, TurningOff shows the off image and
    ''' TurningOn the on image.
    ''' </summary>
    Protected Sub SetStatusCore(ByVal Stat As Status)
        If Common.ScreenIsVGA Then
            If Enabled Then
                If Stat = ValtaTia.ManilaDotNetSDK.ManilaPanelOnOffItem.Status.On Then
                    SwitchImage = My.Resources.ImagesOnOffSwitch.btn_enabled_on
                ElseIf Stat = ValtaTia.ManilaDotNetSDK.ManilaPanelOnOffItem.Status.Off Then
                    SwitchImage = My.Resources.ImagesOnOffSwitch.btn_Enabled_Off
                ElseIf Stat = ValtaTia.ManilaDotNetSDK.ManilaPanelOnOffItem.Status.TurningOff Then
                    SwitchImage = My.Resources.ImagesOnOffSwitch.btn_disabling
                ElseIf Stat = ValtaTia.ManilaDotNetSDK.ManilaPanelOnOffItem.Status.TurningOn Then
                    SwitchImage = My.Resources.ImagesOnOffSwitch.btn_enabling
                End If
            Else
                If Stat = ValtaTia.ManilaDotNetSDK.ManilaPanelOnOffItem.Status.On Then
                    SwitchImage = My.Resources.ImagesOnOffSwitch.btn_disabled_on
                ElseIf Stat = ValtaTia.ManilaDotNetSDK.ManilaPanelOnOffItem.Status.Off Then
                    SwitchImage = My.Resources.ImagesOnOffSwitch.btn_disabled_off
                ElseIf Stat = ValtaTia.ManilaDotNetSDK.ManilaPanelOnOffItem.Status.TurningOff Then
                    SwitchImage = My.Resources.ImagesOnOffSwitch.btn_disabled_off
                ElseIf Stat = ValtaTia.ManilaDotNetSDK.ManilaPanelOnOffItem.Status.TurningOn Then
                    SwitchImage = My.Resources.ImagesOnOffSwitch.btn_disabled_on
                End If
            End If
        Else
            If Enabled Then
                If Stat = ValtaTia.ManilaDotNetSDK.ManilaPanelOnOffItem.Status.On Then
                    SwitchImage = My.Resources.ImagesOnOffSwitch.btn_enabled_on_qvga
                ElseIf Stat = ValtaTia.ManilaDotNetSDK.ManilaPanelOnOffItem.Status.Off Then
                    SwitchImage = My.Resources.ImagesOnOffSwitch.btn_Enabled_Off_qvga
                ElseIf Stat = ValtaTia.ManilaDotNetSDK.ManilaPanelOnOffItem.Status.TurningOff Then
                    SwitchImage = My.Resources.ImagesOnOffSwitch.btn_disabling_qvga
                ElseIf Stat = ValtaTia.ManilaDotNetSDK.ManilaPanelOnOffItem.Status.TurningOn Then
                    SwitchImage = My.Resources.ImagesOnOffSwitch.btn_enabling_qvga
                End If
            Else
                If Stat = ValtaTia.ManilaDotNetSDK.ManilaPanelOnOffItem.Status.On Then
                    SwitchImage = My.Resources.ImagesOnOffSwitch.btn_disabled_on_qvga
                ElseIf Stat = ValtaTia.ManilaDotNetSDK.ManilaPanelOnOffItem.Status.Off Then
                    SwitchImage = My.Resources.ImagesOnOffSwitch.btn_disabled_off_qvga
                ElseIf Stat = ValtaTia.ManilaDotNetSDK.ManilaPanelOnOffItem.Status.TurningOff Then
                    SwitchImage = My.Resources.ImagesOnOffSwitch.btn_disabled_off_qvga
                ElseIf Stat = ValtaTia.ManilaDotNetSDK.ManilaPanelOnOffItem.Status.TurningOn Then
                    SwitchImage = My.Resources.ImagesOnOffSwitch.btn_disabled_on_qvga
                End If
            End If
        End If
        If Not Par Is Nothing Then Par.Invalidate(Me)
    End Sub

    ''' <summary>
    ''' The hit rectangle starts where the switch is drawn but has a fixed size, 90×59 on VGA or
    ''' 45×30 on QVGA, rather than SwitchSize.
    ''' </summary>
    Public Sub OnMouseDown(ByVal X As Integer, ByVal Y As Integer, ByRef DoScroll As Boolean) Implements KListControl.IKListItem.OnMouseDown
        Dim r As Rectangle
        If Common.ScreenIsVGA Then
            r = New Rectangle(Par.Width - 16 - SwitchSize.Width, Fy + diff, 90, 59)
        Else
            r = New Rectangle(Par.Width - 8 - SwitchSize.Width, Fy + diff, 29 + 16, 30)
        End If
        If r.Contains(X, Y) Then
            ' Scrolling is blocked before the Enabled and status checks, so a press on a disabled
            ' or transitioning switch still does not scroll the list.
            DoScroll = False
            'Handle the mousedown
            If Enabled = False Then Exit Sub
            If CurrentStatus = Status.TurningOff Then Exit Sub
            If CurrentStatus = Status.TurningOn Then Exit Sub
            ' The pressed image is set without touching _status. It stays until OnMouseUp calls
            ' SetStatusCore, either through CurrentStatus or directly.
            If CurrentStatus = Status.On Then
                If Common.ScreenIsVGA Then
                    SwitchImage = My.Resources.ImagesOnOffSwitch.btn_enabled_pressedon
                Else
                    SwitchImage = My.Resources.ImagesOnOffSwitch.btn_enabled_pressedon_qvga
                End If
            ElseIf CurrentStatus = Status.Off Then
                If Common.ScreenIsVGA Then
                    SwitchImage = My.Resources.ImagesOnOffSwitch.btn_enabled_pressedOff
                Else
                    SwitchImage = My.Resources.ImagesOnOffSwitch.btn_enabled_pressedOff_qvga
                End If
            End If
            Par.Invalidate(Me)
        Else
            DoScroll = True
        End If
    End Sub

    Dim _status As Status
    Public Property CurrentStatus As Status
        Get
            ' The backing value starts as On, the enum's zero member. Assigning On before any
            ' other value therefore returns early; the constructor has loaded its image.
            Return _status
        End Get
        Set(ByVal value As Status)
            ' Assigning the current value returns without reloading the image or raising
            ' StatusChanged.
            If value = _status Then Exit Property
            'Handle the change of status of the switch
            _status = value
            ' The image is reloaded before the event is raised, so handlers see the row already
            ' showing the new status.
            SetStatusCore(value)
            RaiseEvent StatusChanged(value)
        End Set
    End Property

    Public Sub OnMouseUp(ByVal X As Integer, ByVal Y As Integer, ByVal IsSamePoint As Boolean) Implements KListControl.IKListItem.OnMouseUp
        Dim r As Rectangle
        If Common.ScreenIsVGA Then
            r = New Rectangle(Par.Width - 16 - SwitchSize.Width, Fy + diff, 90, 59)
        Else
            r = New Rectangle(Par.Width - 8 - SwitchSize.Width, Fy + diff, 29 + 16, 30)
        End If
        ' Nothing records where the press began, so a press that started elsewhere and ends on the
        ' switch also toggles it.
        If r.Contains(X, Y) Then
            If Enabled = False Then Exit Sub
            If CurrentStatus = Status.TurningOff Then Exit Sub
            If CurrentStatus = Status.TurningOn Then Exit Sub
            ' Toggling goes through CurrentStatus, so its setter replaces the pressed image and
            ' raises StatusChanged.
            If CurrentStatus = Status.Off Then
                CurrentStatus = Status.On
            ElseIf CurrentStatus = Status.On Then
                CurrentStatus = Status.Off
            End If
        Else
            ' Restores the image for the stored status, undoing a pressed image when the finger
            ' slid off the switch before release.
            SetStatusCore(_status)
            ' Only a tap without movement counts as a click, so dragging the list does not raise
            ' OnClick.
            If IsSamePoint Then
                RaiseEvent OnClick(Me)
            End If
        End If
    End Sub

    Public Event OnClick(ByVal Sender As Object)


    Dim _H As Integer
    Public Property Height() As Integer Implements KListControl.IKListItem.Height
        Get
            Return _H
        End Get
        Set(ByVal value As Integer)
            _H = value
        End Set
    End Property

End Class
