''' <summary>
''' Scrolling list that draws its rows itself. The rows are IKListItem objects stacked top to bottom
''' in YIndex order, each as tall as its Height. A press goes to the row under it, and when that row
''' leaves DoScroll True a drag scrolls the list within its content.
''' </summary>
Public Class KListControl
    Inherits Control

    ''' <summary>
    ''' A row of the list. Render gets the row's bounds in the list's client coordinates and whether
    ''' it is the pressed row; the mouse handlers get client coordinates too.
    ''' </summary>
    Public Interface IKListItem
        Property Bounds() As Rectangle
        Property Parent() As KListControl
        Property Height() As Integer
        Property YIndex() As Integer
        Sub Render(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal isPressed As Boolean)
        Sub OnMouseDown(ByVal X As Integer, ByVal Y As Integer, ByRef DoScroll As Boolean)
        Sub OnMouseUp(ByVal X As Integer, ByVal Y As Integer, ByVal IsSamePoint As Boolean)
    End Interface

    Private ReadOnly Rows As New List(Of IKListItem)
    Private ScrollY As Integer
    Private Pressed As IKListItem
    Private Dragging As Boolean
    Private DownPoint As Point
    Private DownScrollY As Integer

    Public Sub New()
        DoubleBuffered = True
        ResizeRedraw = True
    End Sub

    ''' <summary>
    ''' Adds the row after every row whose YIndex is not higher, so rows with equal indexes keep the
    ''' order they were added in. The list becomes the row's Parent.
    ''' </summary>
    Public Sub AddItem(ByVal item As IKListItem)
        Dim i As Integer = Rows.Count
        While i > 0 AndAlso Rows(i - 1).YIndex > item.YIndex
            i -= 1
        End While
        Rows.Insert(i, item)
        item.Parent = Me
        Invalidate()
    End Sub

    Public Sub Clear()
        Rows.Clear()
        ScrollY = 0
        Pressed = Nothing
        Invalidate()
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return Rows.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As IKListItem
        Get
            Return Rows(index)
        End Get
    End Property

    ''' <summary>
    ''' Repaints one row.
    ''' </summary>
    Public Overloads Sub Invalidate(ByVal item As IKListItem)
        For Each row As KeyValuePair(Of IKListItem, Rectangle) In Layout()
            If row.Key Is item Then
                Invalidate(row.Value)
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' A row that leaves Height at 0 takes one default row height, 60 on VGA and 30 on QVGA.
    ''' </summary>
    Private Shared Function RowHeight(ByVal row As IKListItem) As Integer
        If row.Height > 0 Then Return row.Height
        If Common.ScreenIsVGA Then Return 60
        Return 30
    End Function

    ''' <summary>
    ''' Each row with its bounds in client coordinates: stacked from the top of the content, which
    ''' is scrolled up by ScrollY, and as wide as the list.
    ''' </summary>
    Private Iterator Function Layout() As IEnumerable(Of KeyValuePair(Of IKListItem, Rectangle))
        Dim top As Integer = -ScrollY
        For Each row As IKListItem In Rows.ToArray()
            Dim bounds As New Rectangle(0, top, ClientSize.Width, RowHeight(row))
            Yield New KeyValuePair(Of IKListItem, Rectangle)(row, bounds)
            top += bounds.Height
        Next
    End Function

    Private Function RowAt(ByVal y As Integer) As IKListItem
        For Each row As KeyValuePair(Of IKListItem, Rectangle) In Layout()
            If y >= row.Value.Top AndAlso y < row.Value.Bottom Then Return row.Key
        Next
        Return Nothing
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        For Each row As KeyValuePair(Of IKListItem, Rectangle) In Layout()
            row.Key.Bounds = row.Value
            If row.Value.IntersectsWith(e.ClipRectangle) Then row.Key.Render(e.Graphics, row.Value, row.Key Is Pressed)
        Next
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        DownPoint = e.Location
        DownScrollY = ScrollY
        Dragging = True
        Pressed = RowAt(e.Y)
        If Pressed IsNot Nothing Then
            Pressed.OnMouseDown(e.X, e.Y, Dragging)
            Invalidate(Pressed)
        End If
    End Sub

    ''' <summary>
    ''' While a press that may scroll is held, the content follows the pointer, never past its top
    ''' or its bottom.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If Not Dragging Then Return
        Dim content As Integer = 0
        For Each row As IKListItem In Rows
            content += RowHeight(row)
        Next
        ScrollY = Math.Max(0, Math.Min(DownScrollY + DownPoint.Y - e.Y, content - ClientSize.Height))
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        Dragging = False
        Pressed = Nothing
        Dim row As IKListItem = RowAt(e.Y)
        If row IsNot Nothing Then row.OnMouseUp(e.X, e.Y, e.Location = DownPoint)
        Invalidate()
    End Sub
End Class
