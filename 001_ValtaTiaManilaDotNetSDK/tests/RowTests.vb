''' <summary>
''' Tests the panel rows through a 240-wide TestList, tapping at x positions picked to land either
''' on a row's own control at the right or on the row's text at x 10. A tap is a press and a release
''' at one point. A press and release at different points serves as a drag, and the row is expected
''' not to click for it. Expected positions scale with the screen kind held in VGA.
''' </summary>
Public Class RowTests
    Private ReadOnly VGA As Boolean = Common.ScreenIsVGA

    ''' <summary>
    ''' The height is set before AddItem, and the list is painted once so that OnPaint gives the row
    ''' its Bounds before the first tap.
    ''' </summary>
    Private Function AddRow(ByVal list As TestList, ByVal row As KListControl.IKListItem) As KListControl.IKListItem
        row.Height = 60
        list.AddItem(row)
        list.PaintAll()
        Return row
    End Function

    <Fact>
    Public Sub TappingACheckBoxRowsBoxTogglesItAndTappingTheRowClicksIt()
        Dim list As New TestList
        Dim row As New ManilaPanelCheckBoxItem
        AddRow(list, row)
        Dim changes As New List(Of Boolean)
        Dim clicks As Integer = 0
        AddHandler row.StatusChanged, Sub(sender, checkedNow) changes.Add(checkedNow)
        AddHandler row.OnClick, Sub(sender) clicks += 1
        ' This is 36 pixels (VGA) or 18 pixels (QVGA) in from the right edge, so x is 204 or 222.
        ' The test expects that point to be on the box.
        Dim boxX As Integer = If(VGA, 240 - 16 - 20, 240 - 8 - 10)

        ' A tap on the box turns Checked on and raises StatusChanged once, with True.
        list.Tap(boxX, 30)
        Assert.True(row.Checked)
        Assert.Equal(New Boolean() {True}, changes.ToArray())

        list.Tap(boxX, 30)
        Assert.False(row.Checked)

        ' A tap on the text raises OnClick and leaves Checked unchanged.
        list.Tap(10, 30)
        Assert.Equal(1, clicks)
        Assert.False(row.Checked)

        list.Press(10, 30)
        ' The release is 5 pixels below the press, so it is not the same point and no click is
        ' counted.
        list.Release(10, 35)
        Assert.Equal(1, clicks)
    End Sub

    <Fact>
    Public Sub ADisabledCheckBoxRowIgnoresTaps()
        Dim list As New TestList
        Dim row As New ManilaPanelCheckBoxItem With {.Enabled = False}
        AddRow(list, row)
        Dim clicks As Integer = 0
        AddHandler row.OnClick, Sub(sender) clicks += 1

        ' The rest of this test expects a disabled row to ignore taps on both its box and its
        ' text.
        list.Tap(If(VGA, 240 - 16 - 20, 240 - 8 - 10), 30)
        list.Tap(10, 30)
        Assert.False(row.Checked)
        Assert.Equal(0, clicks)
    End Sub

    <Fact>
    Public Sub TappingAnOnOffRowsSwitchTurnsItOverButNotWhileItIsTurning()
        Dim list As New TestList
        Dim row As New ManilaPanelOnOffItem
        AddRow(list, row)
        Dim changes As New List(Of ManilaOnOffSwitch.Status)
        Dim clicks As Integer = 0
        AddHandler row.StatusChanged, Sub(status) changes.Add(status)
        AddHandler row.OnClick, Sub(sender) clicks += 1
        ' This is 61 pixels (VGA) or 30 pixels (QVGA) in from the right edge, so x is 179 or 210.
        ' The test expects that point to be on the switch.
        Dim switchX As Integer = If(VGA, 240 - 16 - 45, 240 - 8 - 22)

        ' The row starts On, so the first tap turns it Off.
        Assert.Equal(ManilaPanelOnOffItem.Status.On, row.CurrentStatus)
        list.Tap(switchX, 30)
        Assert.Equal(ManilaPanelOnOffItem.Status.Off, row.CurrentStatus)
        list.Tap(switchX, 30)
        Assert.Equal(ManilaPanelOnOffItem.Status.On, row.CurrentStatus)
        Assert.Equal(New ManilaOnOffSwitch.Status() {ManilaOnOffSwitch.Status.Off, ManilaOnOffSwitch.Status.On}, changes.ToArray())

        ' With the status set directly to TurningOn, the tap must leave it unchanged.
        row.CurrentStatus = ManilaPanelOnOffItem.Status.TurningOn
        list.Tap(switchX, 30)
        Assert.Equal(ManilaPanelOnOffItem.Status.TurningOn, row.CurrentStatus)

        list.Tap(10, 30)
        ' The switch taps above are not counted as row clicks; only this tap on the text counts.
        Assert.Equal(1, clicks)

        ' A disabled row still shows whether it is on.
        row.Enabled = False
        ' The private SwitchImage is read with the row disabled and Off, and then again with it
        ' On. NotSame shows the disabled row still draws a different image for each state.
        row.CurrentStatus = ManilaPanelOnOffItem.Status.Off
        Dim disabledOff As Object = ShownImage(GetType(ManilaPanelOnOffItem), "SwitchImage", row)
        row.CurrentStatus = ManilaPanelOnOffItem.Status.On
        Assert.NotSame(disabledOff, ShownImage(GetType(ManilaPanelOnOffItem), "SwitchImage", row))
    End Sub

    <Fact>
    Public Sub TappingAPanelRowClicksItButDraggingItDoesNot()
        Dim list As New TestList
        Dim row As New ManilaPanelItem
        AddRow(list, row)
        Dim clicks As Integer = 0
        AddHandler row.OnClick, Sub(sender) clicks += 1

        list.Tap(10, 30)
        Assert.Equal(1, clicks)
        list.Press(10, 30)
        list.Release(10, 35)
        Assert.Equal(1, clicks)
    End Sub

    <Fact>
    Public Sub TappingAButtonRowsButtonClicksItAndTappingBesideItDoesNot()
        Dim list As New TestList
        Dim row As New ManilaPanelButtonItem
        ' Here the row is added first and sized afterwards, and the paint that follows gives it
        ' Bounds for height 60.
        list.AddItem(row)
        row.Height = 60
        row.ButtonText = "Go"
        row.ButtonSize = New Size(100, 40)
        list.PaintAll()
        Dim clicks As Integer = 0
        AddHandler row.OnClick, Sub(sender) clicks += 1

        ' The x value is 50 pixels, half the 100-wide button, in from a 10 (VGA) or 5 (QVGA) pixel
        ' margin, so it is 180 or 185. The test expects that point to be on the button.
        list.Tap(240 - If(VGA, 10, 5) - 50, 30)
        Assert.Equal(1, clicks)
        list.Tap(10, 30)
        Assert.Equal(1, clicks)
    End Sub
End Class
