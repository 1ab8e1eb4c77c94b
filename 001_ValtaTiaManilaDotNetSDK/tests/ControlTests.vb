''' <summary>
''' Tests the on/off switch, the progress bar and the message box helper without a window. Private
''' subclasses reach protected members: TestSwitch.Tap sends a press and a release at one point, and
''' TestBar.Paint runs OnPaint onto a white bitmap so its pixels can be read. ShowDialog blocks, so
''' each message-box call is preceded by Answer.NextBox, whose timer answers the box from inside its
''' message loop.
''' </summary>
Public Class ControlTests
    ''' <summary>
    ''' A subclass is needed because OnMouseDown and OnMouseUp are protected.
    ''' </summary>
    Private Class TestSwitch
        Inherits ManilaOnOffSwitch

        Public Sub Tap(ByVal x As Integer, ByVal y As Integer)
            OnMouseDown(New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
            OnMouseUp(New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
        End Sub
    End Class

    Private Class TestBar
        Inherits ManilaProgressBar

        Public Function Paint() As Bitmap
            Dim image As New Bitmap(Width, Height)
            Using g As Graphics = Graphics.FromImage(image)
                g.Clear(Color.White)
                OnPaint(New PaintEventArgs(g, ClientRectangle))
            End Using
            Return image
        End Function
    End Class

    ''' <summary>
    ''' Gives an image of one colour, so a pixel painted from it shows which image was drawn there.
    ''' </summary>
    Private Shared Function Filled(ByVal c As Color) As Bitmap
        Dim image As New Bitmap(200, 20)
        Using g As Graphics = Graphics.FromImage(image)
            g.Clear(c)
        End Using
        Return image
    End Function

    <Fact>
    Public Sub AnOnOffSwitchTakesItsArtSizeAndATapInsideTurnsItOver()
        Dim switch As New TestSwitch
        Dim changes As New List(Of ManilaOnOffSwitch.Status)
        AddHandler switch.StatusChanged, Sub(sender, status) changes.Add(status)

        Assert.Equal(If(Common.ScreenIsVGA, New Size(90, 59), New Size(45, 30)), switch.Size)
        switch.Size = New Size(10, 10)
        ' The test expects the switch to keep its art size even after a 10x10 size is set.
        Assert.Equal(If(Common.ScreenIsVGA, New Size(90, 59), New Size(45, 30)), switch.Size)

        ' The single event recorded in changes shows this first tap changed the status to On, so
        ' the switch did not start On.
        switch.Tap(5, 5)
        Assert.Equal(ManilaOnOffSwitch.Status.On, switch.CurrentStatus)
        ' The x value is twice the width, so the point lies outside the switch and nothing
        ' changes.
        switch.Tap(switch.Width * 2, 5)
        Assert.Equal(ManilaOnOffSwitch.Status.On, switch.CurrentStatus)
        switch.Enabled = False
        switch.Tap(5, 5)
        Assert.Equal(ManilaOnOffSwitch.Status.On, switch.CurrentStatus)
        ' Over all three taps, only the first raised StatusChanged.
        Assert.Equal(New ManilaOnOffSwitch.Status() {ManilaOnOffSwitch.Status.On}, changes.ToArray())

        ' A disabled switch still shows whether it is on.
        Dim disabledOn As Object = ShownImage(GetType(ManilaOnOffSwitch), "Image", switch)
        ' The private field Image is read before and after this change. Because each art property
        ' is its own instance, NotSame shows a disabled switch draws different art for on and off.
        switch.CurrentStatus = ManilaOnOffSwitch.Status.Off
        Assert.NotSame(disabledOn, ShownImage(GetType(ManilaOnOffSwitch), "Image", switch))
    End Sub

    <Fact>
    Public Sub AProgressBarFillsTheShareOfItsRangeThatItsValueReaches()
        Dim bar As New TestBar With {.Size = New Size(100, 10), .FullIMG = Filled(Color.Red), .EMPTYIMG = Filled(Color.Blue)}
        ' The test expects pixel x 10 of the 100-wide bar to be in the filled (red) share and x 50
        ' to be in the empty (blue) share.
        bar.ValueChange = 25
        Dim image As Bitmap = bar.Paint()
        Assert.Equal(Color.Red.ToArgb(), image.GetPixel(10, 5).ToArgb())
        Assert.Equal(Color.Blue.ToArgb(), image.GetPixel(50, 5).ToArgb())

        ' Both ends are set to 100, so the range is empty, and the test expects nothing filled at
        ' x 10.
        bar.MinimumChange = 100
        bar.MaximumChange = 100
        Assert.Equal(Color.Blue.ToArgb(), bar.Paint().GetPixel(10, 5).ToArgb())
    End Sub

    <Fact>
    Public Sub AMessageBoxAnswersTheButtonPressedOrNoneWhenClosed()
        Answer.NextBox("No")
        ' The second button has index 1, which casts to Result.Button2.
        Assert.Equal(ManilaMessageBoxHelper.Result.Button2, ManilaMessageBoxHelper.MessageBoxShow("Title", "Text", "Yes", "No"))
        Answer.NextBox("OK")
        Assert.Equal(ManilaMessageBoxHelper.Result.Button1, ManilaMessageBoxHelper.MessageBoxShow("Title", "Text", "OK"))
        ' Nothing makes the timer close the box without pressing a button, so the answer stays at
        ' its starting value, None.
        Answer.NextBox(Nothing)
        Assert.Equal(ManilaMessageBoxHelper.Result.None, ManilaMessageBoxHelper.MessageBoxShow("Title", "Text", "Yes", "No"))
    End Sub
End Class
