Partial Class ManilaOnOffSwitch

    Private Sub InitializeComponent()
        SuspendLayout()

        Size = New Size(45, 30)

        ResumeLayout(False)

    End Sub
End Class
