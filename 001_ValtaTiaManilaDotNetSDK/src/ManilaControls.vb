''' <summary>
''' Header bar across the top of a form that shows its Text.
''' </summary>
Public Class ManilaHeader
    Inherits Label

    Public Sub New()
        BackColor = Color.Black
        ForeColor = Color.White
        Font = Common.GetButtonsManilaFont(12)
        TextAlign = ContentAlignment.MiddleLeft
    End Sub
End Class

''' <summary>
''' Push button that shows its Text centred in its Font and raises Click.
''' </summary>
Public Class ManilaButton
    Inherits Control

    Private Pressed As Boolean

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        Pressed = True
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        Pressed = False
        Invalidate()
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        ControlPaint.DrawButton(e.Graphics, ClientRectangle, If(Pressed, ButtonState.Pushed, ButtonState.Normal))
        Dim s As SizeF = e.Graphics.MeasureString(Text, Font)
        Using b As New SolidBrush(ForeColor)
            e.Graphics.DrawString(Text, Font, b, (Width - s.Width) / 2, (Height - s.Height) / 2)
        End Using
    End Sub
End Class

''' <summary>
''' Text entry field around a TextBox, TextBox1. Text reads and writes it, and TextChanged is raised
''' when its text changes.
''' </summary>
Public Class ManilaNewTextBox
    Inherits Control

    Public WithEvents TextBox1 As New TextBox

    Public Shadows Event TextChanged(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub New()
        TextBox1.Dock = DockStyle.Fill
        Controls.Add(TextBox1)
    End Sub

    Public Overrides Property Text() As String
        Get
            Return TextBox1.Text
        End Get
        Set(ByVal value As String)
            TextBox1.Text = value
        End Set
    End Property

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox1.TextChanged
        RaiseEvent TextChanged(Me, e)
    End Sub
End Class

''' <summary>
''' Horizontal slider. Pressing or dragging on it moves Value along its width from Minimum to
''' Maximum; a pointer dragged past either end gives a value past that end.
''' </summary>
Public Class ManilaTrackBar
    Inherits Control

    Public Event ValueChanged(ByVal sender As Object, ByVal value As Integer)

    Private _min As Integer = 0
    Private _max As Integer = 100
    Private _value As Integer

    Public Sub New()
        DoubleBuffered = True
        ResizeRedraw = True
    End Sub

    Public Property Minimum() As Integer
        Get
            Return _min
        End Get
        Set(ByVal value As Integer)
            _min = value
            Invalidate()
        End Set
    End Property

    Public Property Maximum() As Integer
        Get
            Return _max
        End Get
        Set(ByVal value As Integer)
            _max = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' ValueChanged is raised only when the value differs.
    ''' </summary>
    Public Property Value() As Integer
        Get
            Return _value
        End Get
        Set(ByVal value As Integer)
            If value = _value Then Exit Property
            _value = value
            Invalidate()
            RaiseEvent ValueChanged(Me, value)
        End Set
    End Property

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        If Width > 0 Then Value = _min + CInt((_max - _min) * e.X / Width)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If e.Button = MouseButtons.Left Then OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        e.Graphics.DrawLine(Pens.DimGray, 0, Height \ 2, Width, Height \ 2)
        If _max = _min Then Return
        Dim x As Integer = CInt(Width * (_value - _min) / (_max - _min))
        e.Graphics.FillRectangle(Brushes.Black, x - 5, 0, 10, Height)
    End Sub
End Class

''' <summary>
''' Check box drawn from the check box art, with its Text beside it. A tap toggles Checked, and
''' CheckStateChanged is raised whenever Checked changes, by a tap or by code.
''' </summary>
Public Class ManilaCheckBox
    Inherits Control

    Public Event CheckStateChanged(ByVal checked As Boolean)

    Private _checked As Boolean
    Public Property Checked() As Boolean
        Get
            Return _checked
        End Get
        Set(ByVal value As Boolean)
            If value = _checked Then Exit Property
            _checked = value
            Invalidate()
            RaiseEvent CheckStateChanged(value)
        End Set
    End Property

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        MyBase.OnClick(e)
        Checked = Not Checked
    End Sub

    Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
        MyBase.OnEnabledChanged(e)
        Invalidate()
    End Sub

    ''' <summary>
    ''' Disabled boxes use the gray art.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim img As Image
        If Common.ScreenIsVGA Then
            If Enabled Then
                img = If(_checked, My.Resources.ImagesCheckBox.CS_Chked, My.Resources.ImagesCheckBox.CS_UnChked)
            Else
                img = If(_checked, My.Resources.ImagesCheckBox.CS_GrayChked, My.Resources.ImagesCheckBox.CS_GrayUnChked)
            End If
        ElseIf Enabled Then
            img = If(_checked, My.Resources.ImagesCheckBox.CS_Chked_qvga, My.Resources.ImagesCheckBox.CS_UnChked_qvga)
        Else
            img = If(_checked, My.Resources.ImagesCheckBox.CS_GrayChked_qvga, My.Resources.ImagesCheckBox.CS_GrayUnChked_qvga)
        End If
        e.Graphics.DrawImage(img, 0, 0)
        Using b As New SolidBrush(ForeColor)
            e.Graphics.DrawString(Text, Font, b, img.Width + 4, 0)
        End Using
    End Sub
End Class

''' <summary>
''' Modal message box with a title, a text and one or two buttons.
''' </summary>
Public Class ManilaMessageBoxHelper
    ''' <summary>
    ''' None is the result of a box closed by neither button.
    ''' </summary>
    Public Enum Result
        Button1
        Button2
        None
    End Enum

    Public Shared Function MessageBoxShow(ByVal title As String, ByVal text As String, ByVal button1 As String) As Result
        Return Show(title, text, button1)
    End Function

    Public Shared Function MessageBoxShow(ByVal title As String, ByVal text As String, ByVal button1 As String, ByVal button2 As String) As Result
        Return Show(title, text, button1, button2)
    End Function

    Private Shared Function Show(ByVal title As String, ByVal text As String, ByVal ParamArray buttons() As String) As Result
        Dim answer As Result = Result.None
        Dim box As New Form With {.Text = title, .ClientSize = New Size(320, 160), .StartPosition = FormStartPosition.CenterScreen, .TopMost = True}
        Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 40}
        For i As Integer = 0 To buttons.Length - 1
            Dim choice As Result = CType(i, Result)
            Dim b As New Button With {.Text = buttons(i), .AutoSize = True}
            AddHandler b.Click, Sub()
                                    answer = choice
                                    box.Close()
                                End Sub
            bar.Controls.Add(b)
        Next
        box.Controls.Add(New Label With {.Text = text, .Dock = DockStyle.Fill})
        box.Controls.Add(New ManilaHeader With {.Text = title, .Dock = DockStyle.Top, .Height = 30})
        box.Controls.Add(bar)
        box.ShowDialog()
        box.Dispose()
        Return answer
    End Function
End Class
