' A user control that draws a progress bar from two images. Each paint stretches the empty image
' across the whole control, then the full image over the left part in proportion to the value.
' Drawing goes into an off-screen bitmap that is then copied to the screen, and the empty
' OnPaintBackground keeps the background from being erased first. OnResize rebuilds that bitmap at
' the new size. The *Change properties set the public fields and repaint, while writing the fields
' directly does not repaint.
Imports System
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing

Public Class ManilaProgressBar

    Public Value_ As Integer = 0
    Public Maximum_ As Integer = 100
    Public Minimum_ As Integer = 0

    Public FullIMG As Bitmap = My.Resources.ImagesProgressBar.CS_PG_Full
    Public EMPTYIMG As Bitmap = My.Resources.ImagesProgressBar.CS_PG_Empty

    Private backBuffer As Bitmap
    Private bufferGraphics As Graphics

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

    Public Property MaximumChange() As Integer
        Get
            Return Maximum_
        End Get
        Set(ByVal value As Integer)
            Maximum_ = value
            Refresh()
        End Set
    End Property

    Public Property MinimumChange() As Integer
        Get
            Return Minimum_
        End Get
        Set(ByVal value As Integer)
            Minimum_ = value
            Refresh()
        End Set
    End Property

    Public Property ValueChange() As Integer
        Get
            Return Value_
        End Get
        Set(ByVal value As Integer)
            Value_ = value
            Refresh()
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Draw the progress bar, based on the control..

        If backBuffer Is Nothing OrElse bufferGraphics Is Nothing Then
            ' Creates the buffer on a paint that comes before any resize has built one.
            backBuffer = New Bitmap(Width, Height)
            If Not bufferGraphics Is Nothing Then bufferGraphics.Dispose()
            bufferGraphics = Graphics.FromImage(backBuffer)
        End If

        ' Repainting the empty image over the whole buffer each time also wipes the fill from the
        ' previous value.
        bufferGraphics.DrawImage(EMPTYIMG, ClientRectangle, New Rectangle(0, 0, EMPTYIMG.Width, EMPTYIMG.Height), GraphicsUnit.Pixel)

        ' Equal limits leave no range to divide by, so the fill is skipped and the empty bar shown.
        If Maximum_ - Minimum_ = 0 Then
            e.Graphics.DrawImage(backBuffer, 0, 0)
            Exit Sub
        End If

        ' Fraction of the range filled, using floating division. Minimum 0, maximum 100 and value
        ' 25 give 0.25.
        Dim p As Double = (Value_ - Minimum_) / (Maximum_ - Minimum_)
        ' With width 200 and p 0.25, len is 50, so the full image is squeezed into the left 50
        ' pixels.
        Dim len As Integer = Width * p

        bufferGraphics.DrawImage(FullIMG, New Rectangle(0, 0, len, Height), New Rectangle(0, 0, FullIMG.Width, FullIMG.Height), GraphicsUnit.Pixel)

        e.Graphics.DrawImage(backBuffer, 0, 0)

    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)

        If Not bufferGraphics Is Nothing Then bufferGraphics.Dispose()
        If Not backBuffer Is Nothing Then backBuffer.Dispose()
        ' The old buffer and its Graphics are disposed first, and the new buffer matches the
        ' current size.
        backBuffer = New Bitmap(Width, Height)
        bufferGraphics = Graphics.FromImage(backBuffer)
    End Sub

End Class
