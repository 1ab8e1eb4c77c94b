' Draws a two-state switch from bitmaps, choosing VGA or QVGA artwork by Common.ScreenIsVGA. The
' state lives in _status. The CurrentStatus setter stores it, has SetStatusCore swap the bitmap,
' then raises StatusChanged. A press shows the pressed bitmap. A release inside the control flips
' On and Off through that same setter, while a release outside only restores the bitmap. TurningOn
' and TurningOff can only be set from code, and while either holds, taps do nothing.
Imports OpenNETCF.Drawing
Imports System.Drawing

Public Class ManilaOnOffSwitch
    Inherits Control
    ''' <summary>
    ''' The bitmap OnPaint draws. Every state or enabled change replaces it, so painting needs no
    ''' state logic.
    ''' </summary>
    Private Image As Image
    Public Sub New()
        InitializeComponent()
        ' Starts on the Off art to match the default _status, since OnPaint draws Image without
        ' checking.
        If Common.ScreenIsVGA Then
            Image = My.Resources.ImagesOnOffSwitch.btn_Enabled_Off
        Else
            Image = My.Resources.ImagesOnOffSwitch.btn_Enabled_Off_qvga
        End If
    End Sub
    ''' <summary>
    ''' Any resize is overridden to a fixed size, 90 by 59 on VGA and 45 by 30 otherwise. OnPaint
    ''' relies on this because it draws the bitmap unscaled.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        If Common.ScreenIsVGA Then
            Size = New Size(90, 59)
        Else
            Size = New Size(45, 30)
        End If
    End Sub

    Dim _status As Status = Status.Off
    ''' <summary>
    ''' Raised on every assignment to CurrentStatus, even when the value is unchanged, after the
    ''' bitmap has been swapped.
    ''' </summary>
    Public Event StatusChanged(ByVal Sender As Object, ByVal Status As Status)
    Public Enum Status
        [On]
        Off
        TurningOn
        TurningOff
    End Enum
    Property CurrentStatus() As Status
        Get
            Return _status
        End Get
        Set(ByVal value As Status)
            ' The field is written first so that StatusChanged handlers reading CurrentStatus see
            ' the new value.
            _status = value
            SetStatusCore(value)
            RaiseEvent StatusChanged(Me, value)
        End Set
    End Property
    Protected Overrides Sub OnEnabledChanged(ByVal e As System.EventArgs)
        MyBase.OnEnabledChanged(e)
        ' Switches between enabled and grey artwork for the unchanged status.
        SetStatusCore(_status)
    End Sub
    ''' <summary>
    ''' Only swaps the image and repaints. It never changes _status and never raises StatusChanged, so
    ''' it is safe to call just to restore the artwork.
    ''' </summary>
    Protected Sub SetStatusCore(ByVal Stat As Status)
        ' Chooses by resolution, then Enabled, then state. When disabled, TurningOff shows the off
        ' art and TurningOn the on art, so a transition is drawn as its target.
        If Common.ScreenIsVGA Then
            If Me.Enabled Then
                If Stat = Status.On Then
                    Image = My.Resources.ImagesOnOffSwitch.btn_enabled_on
                ElseIf Stat = Status.Off Then
                    Image = My.Resources.ImagesOnOffSwitch.btn_Enabled_Off
                ElseIf Stat = Status.TurningOff Then
                    Image = My.Resources.ImagesOnOffSwitch.btn_disabling
                ElseIf Stat = Status.TurningOn Then
                    Image = My.Resources.ImagesOnOffSwitch.btn_enabling
                End If
            Else
                If Stat = Status.On Then
                    Image = My.Resources.ImagesOnOffSwitch.btn_disabled_on
                ElseIf Stat = Status.Off Then
                    Image = My.Resources.ImagesOnOffSwitch.btn_disabled_off
                ElseIf Stat = Status.TurningOff Then
                    Image = My.Resources.ImagesOnOffSwitch.btn_disabled_off
                ElseIf Stat = Status.TurningOn Then
                    Image = My.Resources.ImagesOnOffSwitch.btn_disabled_on
                End If

            End If
        Else
            If Me.Enabled Then
                If Stat = Status.On Then
                    Image = My.Resources.ImagesOnOffSwitch.btn_enabled_on_qvga
                ElseIf Stat = Status.Off Then
                    Image = My.Resources.ImagesOnOffSwitch.btn_Enabled_Off_qvga
                ElseIf Stat = Status.TurningOff Then
                    Image = My.Resources.ImagesOnOffSwitch.btn_disabling_qvga
                ElseIf Stat = Status.TurningOn Then
                    Image = My.Resources.ImagesOnOffSwitch.btn_enabling_qvga
                End If
            Else
                If Stat = Status.On Then
                    Image = My.Resources.ImagesOnOffSwitch.btn_disabled_on_qvga
                ElseIf Stat = Status.Off Then
                    Image = My.Resources.ImagesOnOffSwitch.btn_disabled_off_qvga
                ElseIf Stat = Status.TurningOff Then
                    Image = My.Resources.ImagesOnOffSwitch.btn_disabled_off_qvga
                ElseIf Stat = Status.TurningOn Then
                    Image = My.Resources.ImagesOnOffSwitch.btn_disabled_on_qvga
                End If
            End If
        End If
        Invalidate()
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        e.Graphics.DrawImage(Image, 0, 0)
    End Sub
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' A disabled switch shows no pressed art.
        If Not Me.Enabled Then Return
        Select Case CurrentStatus
            ' Empty cases: while a transition runs, a press changes nothing.
            Case Status.TurningOff
            Case Status.TurningOn
            Case Else
                If Common.ScreenIsVGA Then
                    If CurrentStatus = Status.On Then
                        Image = My.Resources.ImagesOnOffSwitch.btn_enabled_pressedon
                    ElseIf CurrentStatus = Status.Off Then
                        Image = My.Resources.ImagesOnOffSwitch.btn_enabled_pressedOff
                    End If
                Else
                    If CurrentStatus = Status.On Then
                        Image = My.Resources.ImagesOnOffSwitch.btn_enabled_pressedon_qvga
                    ElseIf CurrentStatus = Status.Off Then
                        Image = My.Resources.ImagesOnOffSwitch.btn_enabled_pressedOff_qvga
                    End If
                End If
                Invalidate()
        End Select
    End Sub
    ''' <summary>
    ''' A release counts as inside when the release point lies in the client area.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        If Not Me.Enabled Then Return
        Select Case CurrentStatus
            Case Status.TurningOff
            Case Status.TurningOn
            Case Else
                ' For example, an Off switch released at (10, 10) on a 90 by 59 VGA control
                ' becomes On and raises StatusChanged. A release outside replaces the pressed
                ' bitmap with the normal one for the unchanged state.
                If ClientRectangle.Contains(e.X, e.Y) Then
                    If CurrentStatus = Status.Off Then
                        CurrentStatus = Status.On
                    ElseIf CurrentStatus = Status.On Then
                        CurrentStatus = Status.Off
                    End If
                Else
                    SetStatusCore(_status)
                End If
        End Select
    End Sub
End Class
