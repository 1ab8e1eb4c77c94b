''' <summary>
''' Draws a KListControl row with a black label on the left and an image button on the right,
''' raising OnClick when a release lands on the button. Render recomputes the button rectangle Pos
''' on each paint, and the mouse handlers hit-test against it. Before the first Render, Pos is empty
''' and no tap reaches the button. Setting Parent to a list adds the control returned by Switch() to
''' that list once. ForeColor, Font, ButtonText and Text use the parent without a check, so Parent
''' must be set before they are assigned.
''' </summary>
Public Class ManilaPanelButtonItem
    Implements KListControl.IKListItem
    Implements IDisposable

    ''' <summary>
    ''' Kept for the list. Render positions everything from its bounds argument instead.
    ''' </summary>
    Private Rect As Rectangle
    Public Property Bounds() As Rectangle Implements KListControl.IKListItem.Bounds
        Get
            Return Rect
        End Get
        Set(ByVal value As Rectangle)
            Rect = value
        End Set
    End Property

    Private Par As KListControl
    Public Property Parent() As KListControl Implements KListControl.IKListItem.Parent
        Get
            Return Par
        End Get
        Set(ByVal value As KListControl)
            Par = value
            ' alr keeps the control from being added again if Parent is reassigned. Setting Parent
            ' to Nothing removes nothing.
            If value IsNot Nothing And alr = False Then
                CType(value, Control).Controls.Add(Switch())
                alr = True
            End If
        End Set
    End Property

    Private Btn As Size
    Public Property ButtonSize() As Size
        Get
            Return Btn
        End Get
        Set(ByVal value As Size)
            ' Clearing Pos disables the hit area until the next Render computes it for the new
            ' size.
            If Btn = value Then Exit Property
            Btn = value
            Pos = Drawing.Rectangle.Empty
            If Par IsNot Nothing Then Par.Invalidate(Me)
        End Set
    End Property

    Private BtnCol As System.Drawing.Color
    Public Property ForeColor() As Color
        Get
            Return BtnCol
        End Get
        Set(ByVal value As Color)
            ' Needs Parent set, since Par is used without a check.
            If value = BtnCol Then Exit Property
            Par.Invalidate(Me)
            BtnCol = value
        End Set
    End Property

    Private fnt As Font
    Public Property Font() As Font
        Get
            Return fnt
        End Get
        Set(ByVal value As Font)
            ' There is no equality check, so every assignment repaints the row.
            fnt = value
            Par.Invalidate(Me)
        End Set
    End Property

    Private _buttonText As String
    Public Property ButtonText() As String
        Get
            Return _buttonText
        End Get
        Set(ByVal value As String)
            If _buttonText = value Then Exit Property
            _buttonText = value
            Par.Invalidate(Me)
        End Set
    End Property

    ''' <summary>
    ''' Set once Switch() has been added to a parent.
    ''' </summary>
    Private alr As Boolean
    Private _showSeparator As Boolean
    Public Property ShowSeparator() As Boolean
        Get
            Return _showSeparator
        End Get
        Set(ByVal value As Boolean)
            _showSeparator = value
            If Par IsNot Nothing Then Par.Invalidate(Me)
        End Set
    End Property
    Private _separatorColor As Color
    Public Property SeparatorColor() As Color
        Get
            Return _separatorColor
        End Get
        Set(ByVal value As Color)
            _separatorColor = value
            If Par IsNot Nothing Then Par.Invalidate(Me)
        End Set
    End Property
    Public Event OnClick(ByVal Sender As Object)
    Private _text As String
    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            If _text = value Then Exit Property
            _text = value
            Par.Invalidate(Me)
        End Set
    End Property
    Private yIndexValue As Integer
    Public Property YIndex() As Integer Implements KListControl.IKListItem.YIndex
        Get
            Return yIndexValue
        End Get
        Set(ByVal value As Integer)
            yIndexValue = value
        End Set
    End Property
    Dim disposedValue As Boolean = False        ' To detect redundant calls

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' Releases nothing; only the flag is set.
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub


    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Private Pressed As Boolean

    ''' <summary>
    ''' Button rectangle in list coordinates from the last Render, used by both mouse handlers for
    ''' hit testing.
    ''' </summary>
    Private Pos As Rectangle
    Private BtnImage As Image
    ''' <summary>
    ''' Draws the separator, the row's Text on the left and the button, ButtonSize large, centred
    ''' vertically at the right edge with ButtonText in its Font and ForeColor. Pos takes the
    ''' button's place, so that taps reach it.
    ''' </summary>
    Public Sub Render(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal isPressed As Boolean) Implements KListControl.IKListItem.Render
        ' Loaded lazily so the first paint has the normal art. The mouse handlers swap it
        ' afterwards.
        If BtnImage Is Nothing Then BtnImage = My.Resources.ImagesButton.ses_btn_retry_nor
        If _showSeparator Then
            Using p As New Pen(_separatorColor)
                g.DrawLine(p, 0, bounds.Y, Par.Width, bounds.Y)
            End Using
        End If
        Dim margin As Integer = If(Common.ScreenIsVGA, 10, 5)
        ' For example, bounds (0, 100, 240, 60), an 80 by 40 button and margin 5 give X = 240 - 5
        ' - 80 = 155 and Y = 100 + (60 - 40) \ 2 = 110.
        Pos = New Rectangle(bounds.Right - margin - Btn.Width, bounds.Y + (bounds.Height - Btn.Height) \ 2, Btn.Width, Btn.Height)
        ' The whole bitmap is stretched into Pos, so ButtonSize sets the drawn size.
        g.DrawImage(BtnImage, Pos, New Rectangle(0, 0, BtnImage.Width, BtnImage.Height), GraphicsUnit.Pixel)
        ' Without a Font, a temporary one is made and disposed at the end. A caller's Font is left
        ' alone.
        Dim f As Font = If(fnt, Common.GetButtonsManilaFont(9))
        Dim s As SizeF = g.MeasureString(_buttonText, f)
        Using b As New SolidBrush(BtnCol)
            ' Centres the caption in the button: a 50-wide caption in an 80-wide button starts 15
            ' pixels in.
            g.DrawString(_buttonText, f, b, Pos.X + (Pos.Width - s.Width) / 2, Pos.Y + (Pos.Height - s.Height) / 2)
        End Using
        s = g.MeasureString(_text, f)
        g.DrawString(_text, f, Brushes.Black, margin, bounds.Y + (bounds.Height - s.Height) / 2)
        If fnt Is Nothing Then f.Dispose()
    End Sub
    Public Sub OnMouseDown(ByVal X As Integer, ByVal Y As Integer, ByRef DoScroll As Boolean) Implements KListControl.IKListItem.OnMouseDown
        ' A press on the button stops the list from scrolling and shows the down art. A press
        ' elsewhere lets the list scroll.
        If Pos.Contains(X, Y) Then
            BtnImage = My.Resources.ImagesButton.ses_btn_retry_down
            DoScroll = False
            Pressed = True
            Par.Invalidate(Me)
        Else
            DoScroll = True
        End If
    End Sub
    Public Sub OnMouseUp(ByVal X As Integer, ByVal Y As Integer, ByVal IsSamePoint As Boolean) Implements KListControl.IKListItem.OnMouseUp
        ' Fires even if the press began elsewhere, and ignores IsSamePoint. The art is reset on
        ' every release.
        If Pos.Contains(X, Y) Then
            RaiseEvent OnClick(Me)

        End If
        BtnImage = My.Resources.ImagesButton.ses_btn_retry_nor
        Pressed = False
        Par.Invalidate(Me)
    End Sub
    Private _h As Integer
    Public Property Height() As Integer Implements KListControl.IKListItem.Height
        Get
            Return _h
        End Get
        Set(ByVal value As Integer)
            _h = value
        End Set
    End Property
End Class
