''' <summary>
''' Puts the SDK's controls on a form: a list holding each kind of row (longer than the window, so
''' that a drag scrolls it), an on/off switch and a progress bar. Their events go to the console.
''' </summary>
Module Example
    ''' <summary>
    ''' Windows Forms runs Main on this thread, and Application.Run below needs it.
    ''' </summary>
    <MTAThread()>
    Sub Main()
        Dim form As New Form With {.Text = "ValtaTia.ManilaDotNetSDK", .ClientSize = New Size(480, 640)}
        Dim list As New KListControl With {.Dock = DockStyle.Fill, .BackColor = Color.LightGray}
        Dim bottom As New Panel With {.Dock = DockStyle.Bottom, .Height = 70}
        ' Docking starts with the control added last, so the bottom panel takes its 70 pixels
        ' first and the list fills only what is left above it.
        form.Controls.Add(list)
        form.Controls.Add(bottom)

        Dim host As New ManilaPanelGeneralControlHost With {.YIndex = 0, .Height = 30, .HostedControl = New TextBox With {.Text = "Hosted text box", .Width = 200}}
        list.AddItem(host)

        ' This row has the same YIndex 0 as the host row, and AddItem puts equal indexes in the
        ' order they were added, so it stacks directly under the host.
        Dim separator As New ManilaPanelSeparatorItem With {.YIndex = 0}
        list.AddItem(separator)
        separator.Text = "Rows"

        Dim item As New ManilaPanelItem With {.YIndex = 1, .MainText = "Panel item", .SecondaryText = "Tap the row"}
        list.AddItem(item)
        AddHandler item.OnClick, Sub(sender) Console.WriteLine("Panel item: OnClick")

        Dim check As New ManilaPanelCheckBoxItem With {.YIndex = 2, .MainText = "Check-box row", .SecondaryText = "Tap the box"}
        list.AddItem(check)
        AddHandler check.StatusChanged, Sub(sender, checked) Console.WriteLine("Check-box row: StatusChanged " & checked)
        AddHandler check.OnClick, Sub(sender) Console.WriteLine("Check-box row: OnClick")

        Dim onOff As New ManilaPanelOnOffItem With {.YIndex = 3, .MainText = "On/off row", .SecondaryText = "Tap the switch"}
        list.AddItem(onOff)
        AddHandler onOff.StatusChanged, Sub(status) Console.WriteLine("On/off row: StatusChanged " & status.ToString())
        AddHandler onOff.OnClick, Sub(sender) Console.WriteLine("On/off row: OnClick")

        Dim button As New ManilaPanelButtonItem With {.YIndex = 4}
        list.AddItem(button)
        button.Text = "Button row"
        button.ButtonText = "Press"
        button.ForeColor = Color.Black
        ' On VGA the button is 150x55, which is the size of the button art; on QVGA it is half
        ' that, rounded down to 75x27.
        button.ButtonSize = If(Common.ScreenIsVGA, New Size(150, 55), New Size(75, 27))
        AddHandler button.OnClick, Sub(sender) Console.WriteLine("Button row: OnClick")

        For i As Integer = 1 To 12
            ' These rows take YIndex 5 to 16 and so follow the button row (YIndex 4) in order;
            ' they are what lets a drag scroll the list.
            list.AddItem(New ManilaPanelItem With {.YIndex = 4 + i, .MainText = "Row " & i, .SecondaryText = "Drag to scroll"})
        Next

        Dim switch As New ManilaOnOffSwitch With {.Location = New Point(10, 5)}
        AddHandler switch.StatusChanged, Sub(sender, status) Console.WriteLine("On/off switch: StatusChanged " & status.ToString())
        ' The bar is 19 pixels high, which matches the 347x19 progress art.
        Dim progress As New ManilaProgressBar With {.Location = New Point(120, 25), .Size = New Size(340, 19)}
        progress.ValueChange = 40
        bottom.Controls.Add(switch)
        bottom.Controls.Add(progress)

        ' This blocks in the form's message loop, and the console lines appear while it runs,
        ' until the form is closed.
        Application.Run(form)
    End Sub
End Module
