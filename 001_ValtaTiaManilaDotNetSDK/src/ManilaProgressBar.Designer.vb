<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ManilaProgressBar
    Inherits System.Windows.Forms.Control

    ''' <summary> 
    ''' Clean up any resources being used.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    ''' <summary> 
    ''' Required method for Designer support - do not modify 
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        ' 
        ' ProgressBar
        ' 
        Me.Name = "ProgressBar"
        Me.Size = New System.Drawing.Size(347, 19)
        Me.ResumeLayout(False)

    End Sub

End Class
