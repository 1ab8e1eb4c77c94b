''' <summary>
''' Tests KListControl through TestList, a 240x200 list driven through its protected handlers, using
''' RecordingRow rows that record the bounds, pressed flag and coordinates the list hands them. Each
''' test adds rows, presses, drags or releases, then paints so that layout and scrolling show up in
''' each row's Bounds.
''' </summary>
Public Class KListControlTests
    ''' <summary>
    ''' This is the same default RowHeight gives a row whose Height is 0.
    ''' </summary>
    Private ReadOnly DefaultHeight As Integer = If(Common.ScreenIsVGA, 60, 30)

    <Fact>
    Public Sub RowsStackInYIndexOrderAndTapsGoToTheRowUnderThem()
        Dim list As New TestList
        Dim a As New RecordingRow With {.YIndex = 1, .Height = 40}
        Dim b As New RecordingRow With {.YIndex = 0}
        Dim c As New RecordingRow With {.YIndex = 1, .Height = 50}
        list.AddItem(a)
        list.AddItem(b)
        ' b's lower YIndex moves it ahead of a, and c has the same index as a, so it goes after a.
        ' The order is b, a, c.
        list.AddItem(c)

        Assert.Equal(3, list.Count)
        Assert.Same(b, list(0))
        Assert.Same(a, list(1))
        Assert.Same(c, list(2))
        Assert.Same(list, a.Parent)

        list.PaintAll()
        ' b leaves Height at 0, so it takes DefaultHeight (D). The tops add up to 0, D and D + 40.
        Assert.Equal(New Rectangle(0, 0, 240, DefaultHeight), b.Rendered)
        Assert.Equal(New Rectangle(0, DefaultHeight, 240, 40), a.Rendered)
        Assert.Equal(New Rectangle(0, DefaultHeight + 40, 240, 50), c.Rendered)
        Assert.Equal(a.Rendered, a.Bounds)

        ' The y value D + 5 lies within a's span from D to D + 40, so only a receives the press
        ' and the release.
        list.Tap(10, DefaultHeight + 5)
        Assert.Equal(New Point(10, DefaultHeight + 5), a.Down)
        Assert.Equal(New Point(10, DefaultHeight + 5), a.Up)
        Assert.True(a.UpIsSamePoint)
        Assert.Null(b.Down)
        Assert.Null(c.Up)

        list.Press(10, DefaultHeight + 5)
        ' The release is at x 12, not the press point, so IsSamePoint is False.
        list.Release(12, DefaultHeight + 5)
        Assert.False(a.UpIsSamePoint)
    End Sub

    <Fact>
    Public Sub APressedRowRendersPressedUntilReleased()
        Dim list As New TestList
        Dim row As New RecordingRow With {.Height = 50}
        list.AddItem(row)

        list.Press(10, 10)
        list.PaintAll()
        Assert.True(row.RenderedPressed)
        list.Release(10, 10)
        list.PaintAll()
        Assert.False(row.RenderedPressed)
    End Sub

    <Fact>
    Public Sub ADragScrollsWithinTheContentOnlyWhenTheRowAllowsIt()
        Dim list As New TestList
        Dim rows As New List(Of RecordingRow)
        For i As Integer = 0 To 3
            rows.Add(New RecordingRow With {.YIndex = i, .Height = 100})
            list.AddItem(rows(i))
        Next

        ' The content is 400 high in a 200 client height, so ScrollY stays between 0 and 200.
        ' Dragging from 150 to 100 gives 0 + 150 - 100 = 50, so the first row's top is -50.
        list.Press(10, 150)
        list.DragTo(10, 100)
        list.PaintAll()
        Assert.Equal(-50, rows(0).Bounds.Y)
        ' Here 150 + 1000 = 1150, which is clamped to 200. Likewise 150 - 1000 is clamped to 0 two
        ' steps later.
        list.DragTo(10, -1000)
        list.PaintAll()
        Assert.Equal(-200, rows(0).Bounds.Y)
        Assert.Equal(200, rows(3).Bounds.Bottom)
        list.DragTo(10, 1000)
        list.PaintAll()
        Assert.Equal(0, rows(0).Bounds.Y)
        list.Release(10, 1000)

        ' Row 1 covers y 100 to 200, so the press lands on it and it sets DoScroll to False, and
        ' the drag is ignored.
        rows(1).Scrolls = False
        list.Press(10, 150)
        list.DragTo(10, 50)
        list.PaintAll()
        Assert.Equal(0, rows(0).Bounds.Y)
        list.Release(10, 50)

        ' After the release, Dragging is False, so a move with no press does not scroll.
        list.DragTo(10, 0)
        list.PaintAll()
        Assert.Equal(0, rows(0).Bounds.Y)
    End Sub

    <Fact>
    Public Sub AShortListDoesNotScrollAndClearEmptiesIt()
        Dim list As New TestList
        Dim row As New RecordingRow With {.Height = 50}
        list.AddItem(row)
        list.Press(10, 10)
        ' The content is 50 high, so content minus height is -150, and Max(0, Min(110, -150))
        ' keeps ScrollY at 0.
        list.DragTo(10, -100)
        list.PaintAll()
        Assert.Equal(0, row.Rendered.Y)
        list.Release(10, -100)

        list.Clear()
        Assert.Equal(0, list.Count)
    End Sub
End Class
