' Draws a KListControl row with an optional icon, a main and a secondary line of text, and a
' magenta-keyed checkbox bitmap at the right edge. The Checked setter stores _checked, has
' SetCheckedCore pick the bitmap, and raises StatusChanged only on a real change. Render caches
' the row top in Fy and the box offset in diff. Both mouse handlers rebuild the box rectangle from
' these, so hit testing follows this row's latest paint. A press on the box shows grey art and a
' release on it toggles Checked. A release elsewhere restores the art and may raise OnClick.
Imports System.Drawing.Imaging

Public Class ManilaPanelCheckBoxItem
    Implements KListControl.IKListItem
    Implements IDisposable

    ''' <summary>
    ''' Stored for the list only. Render works from its bounds argument.
    ''' </summary>
    Private Rect As Rectangle
    Public Property Bounds() As Rectangle Implements KListControl.IKListItem.Bounds
        Get
            Return Rect
        End Get
        Set(ByVal value As Rectangle)
            Rect = value
        End Set
    End Property

    Private Par As KListControl
    Public Property Parent() As KListControl Implements KListControl.IKListItem.Parent
        Get
            Return Par
        End Get
        Set(ByVal value As KListControl)
            Par = value
        End Set
    End Property

    ''' <summary>
    ''' Size of the unchecked art. It places the box and its vertical offset, while drawing and hit
    ''' testing use fixed 41 by 34 or 21 by 17 areas.
    ''' </summary>
    Private BoxSize As Size
    Private SwitchImage As Image

    ''' <summary>
    ''' A new row is enabled and unchecked, showing the unchecked box, whose size BoxSize takes.
    ''' </summary>
    Public Sub New()
        _enabled = True
        If Common.ScreenIsVGA Then
            SwitchImage = My.Resources.ImagesCheckBox.CS_UnChked
        Else
            SwitchImage = My.Resources.ImagesCheckBox.CS_UnChked_qvga
        End If
        BoxSize = SwitchImage.Size
    End Sub

    ''' <summary>
    ''' Vertical offsets of the box and the icon. Each is computed on the first Render while still 0
    ''' and then reused, so every later row is assumed to have the first row's height.
    ''' </summary>
    Private diff As Integer
    Private diff2 As Integer

    Private _enabled As Boolean
    Public Property Enabled() As Boolean
        Get
            Return _enabled
        End Get
        Set(ByVal value As Boolean)
            ' Only stores the flag. The art changes at the next SetCheckedCore, such as after a
            ' Checked change or a release.
            _enabled = value
        End Set
    End Property
    Private _showSeparator As Boolean
    Public Property ShowSeparator() As Boolean
        Get
            Return _showSeparator
        End Get
        Set(ByVal value As Boolean)
            _showSeparator = value
            If Par IsNot Nothing Then Par.Invalidate(Me)
        End Set
    End Property
    Private _separatorColor As Color
    Public Property SeparatorColor() As Color
        Get
            Return _separatorColor
        End Get
        Set(ByVal value As Color)
            _separatorColor = value
            If Par IsNot Nothing Then Par.Invalidate(Me)
        End Set
    End Property

    ''' <summary>
    ''' Top of the bounds from the last Render, needed by the mouse handlers to find the box.
    ''' </summary>
    Private Fy As Integer
    Public Sub Render(ByVal g As Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal isPressed As Boolean) Implements KListControl.IKListItem.Render
        Fy = bounds.Y
        ' Both fonts are created and disposed on every paint.
        Dim fn As New Font("Helvetica Neue OTS", 9, FontStyle.Regular)
        Dim fn2 As New Font("Helvetica Neue OTS", 7, FontStyle.Regular)

        ' The halves are Double and the result is rounded to Integer. For example, a 61-high row
        ' and 34-high box give 30.5 - 17 = 13.5, which rounds to 14.
        If diff = 0 Then diff = bounds.Height / 2 - (BoxSize.Height / 2)

        If img IsNot Nothing Then
            ' Cached from the first icon drawn, so a later icon of another height keeps the old
            ' offset.
            If diff2 = 0 Then diff2 = bounds.Height / 2 - img.Height / 2
            If Common.ScreenIsVGA Then
                g.DrawImage(img, 10, bounds.Y + diff2)
            Else
                g.DrawImage(img, 5, bounds.Y + diff2)
            End If
        End If

        Dim IA As New ImageAttributes
        ' Magenta pixels in the checkbox art are left undrawn.
        IA.SetColorKey(Color.Magenta, Color.Magenta)
        Dim Y As Integer = bounds.Y
        If _showSeparator Then
            Using p As New Pen(_separatorColor)
                g.DrawLine(p, 0, Y, Par.Width, Y)
            End Using
        End If
        If Common.ScreenIsVGA Then
            g.DrawString(_mainText, fn, Brushes.Black, 70, Y + 14)
            g.DrawString(_secondaryText, fn2, Brushes.Black, 70, Y + 42)
            ' For example, a 480-wide list and a 41-wide box put the box at x = 480 - 16 - 41 =
            ' 423.
            g.DrawImage(SwitchImage, New Rectangle(Par.Width - 16 - BoxSize.Width, bounds.Y + diff, 41, 34), 0, 0, 41, 34, GraphicsUnit.Pixel, IA)
        Else
            g.DrawString(_mainText, fn, Brushes.Black, 35, Y + 7)
            g.DrawString(_secondaryText, fn2, Brushes.Black, 35, Y + 20)
            g.DrawImage(SwitchImage, New Rectangle(Par.Width - 8 - BoxSize.Width, bounds.Y + diff, 21, 17), 0, 0, 21, 17, GraphicsUnit.Pixel, IA)
        End If
        fn.Dispose()
        fn2.Dispose()
        IA.Dispose()

    End Sub
    Public Event StatusChanged(ByVal Sender As Object, ByVal Checked As Boolean)

    ' Using System.Windows.Forms.Control Is not recommended because of performance issues
    Private _mainText As String
    Public Property MainText() As String
        Get
            Return _mainText
        End Get
        Set(ByVal value As String)
            ' Repaints the whole list rather than this row, and only when a parent exists.
            If value = _mainText Then Exit Property
            _mainText = value
            If (Par IsNot Nothing) Then
                Par.Invalidate()
            End If
        End Set
    End Property

    Private _secondaryText As String
    Public Property SecondaryText() As String
        Get
            Return _secondaryText
        End Get
        Set(ByVal value As String)
            If value = _secondaryText Then Exit Property
            _secondaryText = value
            If (Par IsNot Nothing) Then
                Par.Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Chooses the art from Enabled, the given state and the resolution without touching _checked
    ''' or raising events. Par must be set.
    ''' </summary>
    Protected Sub SetCheckedCore(ByVal Checked As Boolean)
        If Me.Enabled Then
            If Checked Then
                If Common.ScreenIsVGA Then
                    SwitchImage = My.Resources.ImagesCheckBox.CS_Chked
                Else
                    SwitchImage = My.Resources.ImagesCheckBox.CS_Chked_qvga
                End If
            Else
                If Common.ScreenIsVGA Then
                    SwitchImage = My.Resources.ImagesCheckBox.CS_UnChked
                Else
                    SwitchImage = My.Resources.ImagesCheckBox.CS_UnChked_qvga
                End If
            End If

        Else
            ' Disabled rows use grey art, the same art a press shows.
            If Checked Then
                If Common.ScreenIsVGA Then
                    SwitchImage = My.Resources.ImagesCheckBox.CS_GrayChked
                Else
                    SwitchImage = My.Resources.ImagesCheckBox.CS_GrayChked_qvga
                End If


            Else
                If Common.ScreenIsVGA Then
                    SwitchImage = My.Resources.ImagesCheckBox.CS_GrayUnChked
                Else
                    SwitchImage = My.Resources.ImagesCheckBox.CS_GrayUnChked_qvga
                End If


            End If
        End If
        Par.Invalidate(Me)
    End Sub
    Private Sel As Boolean
    Private img As Image
    Public Property Image() As Image
        Get
            Return img
        End Get
        Set(ByVal value As Image)
            img = value
        End Set
    End Property
    Private _checked As Boolean
    Public Property Checked() As Boolean
        Get
            Return _checked
        End Get
        Set(ByVal value As Boolean)
            ' An unchanged value neither swaps the art nor raises StatusChanged.
            If value = _checked Then Exit Property
            _checked = value
            SetCheckedCore(value)
            RaiseEvent StatusChanged(Me, value)
        End Set
    End Property


    Private xIndexValue As Integer
    Private yIndexValue As Integer
    Public Property YIndex() As Integer Implements KListControl.IKListItem.YIndex
        Get
            Return yIndexValue
        End Get
        Set(ByVal value As Integer)
            yIndexValue = value
        End Set
    End Property

    Dim disposedValue As Boolean = False        ' To detect redundant calls

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub


    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Stored as an Integer: CInt(True) is -1 and CInt(False) is 0, and the getter reads any
    ''' non-zero value as True.
    ''' </summary>
    Private _Selectable As Integer
    Property Selectable() As Boolean
        Get
            Return _Selectable
        End Get
        Set(ByVal value As Boolean)
            _Selectable = CInt(value)
        End Set
    End Property

    Public Sub OnMouseDown(ByVal X As Integer, ByVal Y As Integer, ByRef DoScroll As Boolean) Implements KListControl.IKListItem.OnMouseDown
        Dim rct As Rectangle
        If Common.ScreenIsVGA Then
            ' This is the same rectangle Render draws, so it only matches once Render has set Fy
            ' and diff.
            rct = New Rectangle(Par.Width - 16 - BoxSize.Width, Fy + Me.diff, 41, 34)
        Else
            rct = New Rectangle(Par.Width - 8 - BoxSize.Width, Fy + Me.diff, 21, 17)
        End If
        If rct.Contains(X, Y) Then

            ' Set before the Enabled check, so a press on a disabled box still does not scroll the
            ' list.
            DoScroll = False
            If Not Enabled Then Exit Sub

            ' Pressed feedback reuses the grey art. The release restores the normal art.
            If Common.ScreenIsVGA Then
                If Not Checked Then
                    SwitchImage = My.Resources.ImagesCheckBox.CS_GrayUnChked
                Else
                    SwitchImage = My.Resources.ImagesCheckBox.CS_GrayChked
                End If
            Else
                If Not Checked Then
                    SwitchImage = My.Resources.ImagesCheckBox.CS_GrayUnChked_qvga
                Else
                    SwitchImage = My.Resources.ImagesCheckBox.CS_GrayChked_qvga
                End If
            End If
            Par.Invalidate(Me)
        Else
            DoScroll = True
        End If


    End Sub
    Public Event OnClick(ByVal Sender As Object)

    Public Sub OnMouseUp(ByVal X As Integer, ByVal Y As Integer, ByVal IsSamePoint As Boolean) Implements KListControl.IKListItem.OnMouseUp
        ' A disabled row ignores releases entirely, including OnClick.
        If Not Enabled Then Exit Sub
        Dim rct As Rectangle
        If Common.ScreenIsVGA Then
            rct = New Rectangle(Par.Width - 16 - BoxSize.Width, Fy + Me.diff, 41, 34)
        Else
            rct = New Rectangle(Par.Width - 8 - BoxSize.Width, Fy + Me.diff, 21, 17)
        End If
        If rct.Contains(X, Y) Then
            ' Goes through the setter, so the art is swapped and StatusChanged is raised.
            Checked = Not Checked
        Else
            ' Replaces any grey pressed art left from a press on the box. OnClick fires only when
            ' IsSamePoint is True.
            SetCheckedCore(Checked)
            If IsSamePoint Then
                RaiseEvent OnClick(Me)
            End If
        End If

    End Sub
    Private _h As Integer
    Public Property Height() As Integer Implements KListControl.IKListItem.Height
        Get
            Return _h
        End Get
        Set(ByVal value As Integer)
            _h = value
        End Set
    End Property
End Class
