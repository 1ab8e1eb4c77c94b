''' <summary>
''' A list that a test presses, drags, releases and paints as the window system would.
''' </summary>
Friend Class TestList
    Inherits KListControl

    Public Sub New()
        Size = New Size(240, 200)
    End Sub

    Public Sub Press(ByVal x As Integer, ByVal y As Integer)
        OnMouseDown(New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
    End Sub

    Public Sub DragTo(ByVal x As Integer, ByVal y As Integer)
        OnMouseMove(New MouseEventArgs(MouseButtons.Left, 0, x, y, 0))
    End Sub

    Public Sub Release(ByVal x As Integer, ByVal y As Integer)
        OnMouseUp(New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
    End Sub

    Public Sub Tap(ByVal x As Integer, ByVal y As Integer)
        Press(x, y)
        Release(x, y)
    End Sub

    Public Sub PaintAll()
        Using image As New Bitmap(Width, Height), g As Graphics = Graphics.FromImage(image)
            OnPaint(New PaintEventArgs(g, ClientRectangle))
        End Using
    End Sub
End Class

''' <summary>
''' A row that records what the list hands it.
''' </summary>
Friend Class RecordingRow
    Implements KListControl.IKListItem

    Public Property Bounds As Rectangle Implements KListControl.IKListItem.Bounds
    Public Property Parent As KListControl Implements KListControl.IKListItem.Parent
    Public Property Height As Integer Implements KListControl.IKListItem.Height
    Public Property YIndex As Integer Implements KListControl.IKListItem.YIndex

    Public Scrolls As Boolean = True
    Public Rendered As Rectangle
    Public RenderedPressed As Boolean
    Public Down As Point?
    Public Up As Point?
    Public UpIsSamePoint As Boolean

    Public Sub Render(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal isPressed As Boolean) Implements KListControl.IKListItem.Render
        Rendered = bounds
        RenderedPressed = isPressed
    End Sub

    Public Sub OnMouseDown(ByVal X As Integer, ByVal Y As Integer, ByRef DoScroll As Boolean) Implements KListControl.IKListItem.OnMouseDown
        Down = New Point(X, Y)
        DoScroll = Scrolls
    End Sub

    Public Sub OnMouseUp(ByVal X As Integer, ByVal Y As Integer, ByVal IsSamePoint As Boolean) Implements KListControl.IKListItem.OnMouseUp
        Up = New Point(X, Y)
        UpIsSamePoint = IsSamePoint
    End Sub
End Class

Friend Module Answer
    ''' <summary>
    ''' Answers the next modal box, from inside its own message loop: presses the button with the
    ''' given text, or closes the box when the text is Nothing.
    ''' </summary>
    Sub NextBox(ByVal buttonText As String)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each box As Form In Application.OpenForms
                                       timer.Stop()
                                       If buttonText Is Nothing Then
                                           box.Close()
                                       Else
                                           FindButton(box, buttonText).PerformClick()
                                       End If
                                       Return
                                   Next
                               End Sub
        timer.Start()
    End Sub

    Private Function FindButton(ByVal parent As Control, ByVal text As String) As Button
        For Each c As Control In parent.Controls
            If TypeOf c Is Button AndAlso c.Text = text Then Return CType(c, Button)
            Dim inner As Button = FindButton(c, text)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function
End Module

Friend Module Shown
    ''' <summary>
    ''' The image that a switch or row keeps in its private field to draw.
    ''' </summary>
    Function ShownImage(ByVal type As Type, ByVal field As String, ByVal o As Object) As Object
        Return type.GetField(field, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(o)
    End Function
End Module
