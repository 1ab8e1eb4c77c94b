' A row for KListControl that draws an optional image at the left, an optional separator line
' along its top edge, and a main and a secondary line of text beside the image. Positions depend
' on whether the screen is VGA or QVGA. The list calls Render with the row's bounds, and Render
' keeps them so OnMouseUp can tell whether a tap landed in this row. Only a tap without movement
' raises OnClick. The first non-null Parent gets Switch added to its Controls.
Imports System.Drawing
Imports System.Windows.Forms

Public Class ManilaPanelItem
    Implements KListControl.IKListItem
    Implements IDisposable

    Dim Rect As Rectangle
    Dim Par As KListControl
    ''' <summary>
    ''' Set once Switch has been added, so later Parent assignments never add it a second time.
    ''' </summary>
    Dim alr As Boolean

    Public Property Bounds() As Rectangle Implements KListControl.IKListItem.Bounds
        Get
            Return Rect
        End Get
        Set(ByVal value As Rectangle)
            Rect = value
        End Set
    End Property

    Public Property Parent() As ValtaTia.ManilaDotNetSDK.KListControl Implements ValtaTia.ManilaDotNetSDK.KListControl.IKListItem.Parent
        Get
            Return Par
        End Get
        Set(ByVal value As ValtaTia.ManilaDotNetSDK.KListControl)
            Par = value
            ' Par is replaced even when value is Nothing; only the first non-null parent receives
            ' Switch.
            If Not value Is Nothing And alr = False Then
                Par.Controls.Add(Switch)
                alr = True
            End If
        End Set
    End Property

    Dim _showSeparator As Boolean
    Public Property ShowSeparator() As Boolean
        Get
            Return _showSeparator
        End Get
        Set(ByVal value As Boolean)
            _showSeparator = value
            ' Passes this item to the parent's Invalidate, while the text setters call the
            ' parameterless Invalidate on the whole parent.
            If Not Par Is Nothing Then Par.Invalidate(Me)
        End Set
    End Property

    Dim _separatorColor As Color
    Public Property SeparatorColor() As Color
        Get
            Return _separatorColor
        End Get
        Set(ByVal value As Color)
            _separatorColor = value
            If Not Par Is Nothing Then Par.Invalidate(Me)
        End Set
    End Property

    ''' <summary>
    ''' The bounds from the last Render call; OnMouseUp hit-tests against them rather than against
    ''' Rect.
    ''' </summary>
    Dim bnds As Rectangle
    ''' <summary>
    ''' Vertical offset that centres the image in the row. It is computed on the first render with
    ''' an image and then kept, so later image or height changes do not move it. Example: row height
    ''' 80 and image height 48 give 40 - 24 = 16.
    ''' </summary>
    Dim diff2 As Integer
    Public Sub Render(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal isPressed As Boolean) Implements KListControl.IKListItem.Render

        bnds = bounds
        If Not img Is Nothing Then
            If diff2 = 0 Then diff2 = bounds.Height / 2 - img.Height / 2
            ' Image x is 10 on VGA and 5 on QVGA, keeping the same physical margin at double pixel
            ' density.
            If Common.ScreenIsVGA Then
                g.DrawImage(img, 10, bounds.Y + diff2)
            Else
                g.DrawImage(img, 5, bounds.Y + diff2)
            End If
        End If

        Dim sy As Integer = bounds.Y
        ' The line runs along the row's top edge across the parent's full width, so it divides
        ' this row from the one above.
        If _showSeparator Then
            Using p As New Pen(_separatorColor)
                g.DrawLine(p, 0, sy, Par.Width, sy)
            End Using
        End If

        Dim F, SF As Font
        ' Both fonts are created on every Render call and disposed at its end.
        F = New Font("Helvetica Neue OTS", 9, FontStyle.Regular)
        SF = New Font("Helvetica Neue OTS", 7, FontStyle.Regular)

        ' Text starts at x 70 on VGA and 35 on QVGA, leaving room for the image; the secondary
        ' line sits below the main one.
        If Common.ScreenIsVGA = True Then
            g.DrawString(_mainText, F, Brushes.Black, 70, sy + 14)
            g.DrawString(_secondaryText, SF, Brushes.Black, 70, sy + 42)
        Else ' QVGA
            g.DrawString(_mainText, F, Brushes.Black, 35, sy + 7)
            g.DrawString(_secondaryText, SF, Brushes.Black, 35, sy + 20)
        End If
        F.Dispose()
        SF.Dispose()

    End Sub

    Dim _mainText, _secondaryText As String
    Public Property MainText() As String
        Get
            Return _mainText
        End Get
        Set(ByVal value As String)
            ' VB string comparison treats Nothing as equal to "", so assigning "" to an unset text
            ' does not repaint.
            If value <> _mainText Then
                _mainText = value
                If Not Par Is Nothing Then Par.Invalidate()
            End If
        End Set
    End Property

    Public Property SecondaryText() As String
        Get
            Return _secondaryText
        End Get
        Set(ByVal value As String)
            If value <> _secondaryText Then
                _secondaryText = value
                If Not Par Is Nothing Then Par.Invalidate()
            End If
        End Set
    End Property

    Dim Sel As Boolean

    Dim img As System.Drawing.Image
    ''' <summary>
    ''' Changing the image triggers no repaint, and diff2 stays at the offset computed for the first
    ''' image.
    ''' </summary>
    Public Property Image() As System.Drawing.Image
        Get
            Return img
        End Get
        Set(ByVal value As System.Drawing.Image)
            img = value
        End Set
    End Property

#Region "IDisposable Support"
    Private _yIndex As Integer
    Private disposedValue As Boolean

    Property YIndex() As Integer Implements KListControl.IKListItem.YIndex
        Get
            Return _yIndex
        End Get
        Set(ByVal value As Integer)
            _yIndex = value
        End Set
    End Property

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

#End Region

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Public Sub OnMouseDown(ByVal X As Integer, ByVal Y As Integer, ByRef DoScroll As Boolean) Implements KListControl.IKListItem.OnMouseDown
        ' A press anywhere in this row always lets the list scroll.
        DoScroll = True
    End Sub

    Public Sub OnMouseUp(ByVal X As Integer, ByVal Y As Integer, ByVal IsSamePoint As Boolean) Implements KListControl.IKListItem.OnMouseUp
        ' Until the first render, bnds is empty and no click is raised. Only a tap without movement
        ' counts as a click, so a drag that scrolls the list does not.
        If bnds.Contains(X, Y) And IsSamePoint Then
            RaiseEvent OnClick(Me)
        End If
    End Sub

    Public Event OnClick(ByVal Sender As Object)

    Dim _h As Integer
    ''' <summary>
    ''' Starts at 0 until the owner assigns a height.
    ''' </summary>
    Public Property Height() As Integer Implements KListControl.IKListItem.Height
        Get
            Return _h
        End Get
        Set(ByVal value As Integer)
            _h = value
        End Set
    End Property

End Class
