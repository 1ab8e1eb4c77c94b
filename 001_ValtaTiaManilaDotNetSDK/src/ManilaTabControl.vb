' A control that paints a 72-pixel strip along its bottom edge and lays out each page's tab icon
' on it, left to right. Pages holds the pages, each a list of controls with an optional TabImage.
' Painting is all the control does here.
Imports System.Drawing

Friend Class ManilaTabControl
    Inherits Control

    Dim _pages As New ManilaTabControlPages

    Public ReadOnly Property Pages() As ManilaTabControlPages
        Get
            Return _pages
        End Get
    End Property

    Dim _TabIconDistance As Integer = 40
    Public Property TabIconsDistance() As Integer
        Get
            Return _TabIconDistance
        End Get
        Set(ByVal value As Integer)
            _TabIconDistance = value
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        ' A 28×72 slice of the background image is stretched across the full width of the bottom
        ' strip.
        e.Graphics.DrawImage(My.Resources.ImagesManilaTabControl.SliderBack, New Rectangle(0, Me.Height - 72, Me.Width, 72), New Rectangle(0, 0, 28, 72), GraphicsUnit.Pixel)

        Dim c As Integer = 0
        Dim x As Integer = 0

        For Each Page As ManilaTabControlPage In _pages
            If Not Page.TabImage Is Nothing Then
                ' An icon's x is the widths of the earlier icons plus the spacing times its index.
                ' Two earlier 48-wide icons at index 2 with spacing 40 give 96 + 80 = 176; y is 15
                ' below the strip's top.
                e.Graphics.DrawImage(Page.TabImage, New Point(x + _TabIconDistance * c, Me.Height - 72 + 15))
                x += Page.TabImage.Width
            End If

            ' c counts every page, so a page without an image still adds one gap.
            c += 1
        Next
    End Sub

End Class

Friend Class ManilaTabControlPages
    Inherits List(Of ManilaTabControlPage)

End Class

Friend Class ManilaTabControlPage
    Inherits List(Of Control)

    Dim img As Image

    Public Property TabImage() As Image
        Get
            Return img
        End Get
        Set(ByVal value As Image)
            img = value
        End Set
    End Property

End Class
