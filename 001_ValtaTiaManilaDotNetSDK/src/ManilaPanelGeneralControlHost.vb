' Hosts an ordinary Control as a KListControl row. The first non-Nothing Parent adds HostedControl
' to that list's Controls, and Render moves the control to follow the row. The mouse handlers are
' empty, so taps reach the hosted control directly and DoScroll keeps whatever value the list
' passed in. The Obsolete attribute makes the compiler warn any code that uses this class.
Imports ValtaTia.ManilaDotNetSDK.KListControl

<Obsolete("Using this way to add controls to the list will cause it to scroll really slow. Make your own control and Implement IKlistItem interface for better performance.")> _
Public Class ManilaPanelGeneralControlHost
    Implements IKListItem
    Implements IDisposable

    Private Rect As Rectangle
    Public Property Bounds() As Rectangle Implements IKListItem.Bounds
        Get
            Return Rect
        End Get
        Set(ByVal value As Rectangle)
            Rect = value
        End Set
    End Property

    Private Par As KListControl
    Public Property Parent() As KListControl Implements IKListItem.Parent
        Get
            Return Par
        End Get
        Set(ByVal value As KListControl)
            Par = value
            If value IsNot Nothing And alr = False Then
                ' HostedControl must be set before Parent, since the control is added only for the
                ' first non-Nothing parent and alr blocks any later add.
                value.Controls.Add(HostedControl)
                alr = True
            End If
        End Set
    End Property

    Private Ctrl As Control
    Public Property HostedControl() As Control
        Get
            Return Ctrl
        End Get
        Set(ByVal value As Control)
            Ctrl = value
        End Set
    End Property

    Private alr As Boolean

    ''' <summary>
    ''' Offset of the control inside the row. It starts at (0, 0).
    ''' </summary>
    Private originallocation As Point

    Private Sel As Boolean

    Public Sub Render(ByVal g As Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal isPressed As Boolean) Implements IKListItem.Render
        ' The control's own location is captured as the offset only when both coordinates equal
        ' Integer.MaxValue.
        If originallocation.X = Integer.MaxValue And originallocation.Y = Integer.MaxValue Then
            If Ctrl IsNot Nothing Then originallocation = Ctrl.Location
        End If

        If Ctrl IsNot Nothing Then
            If isPressed = True Then
                ' originallocation is an offset from the row's corner. For example, a row at (0,
                ' 120) with offset (5, 8) puts the control at (5, 128). The control only moves
                ' when isPressed is True.
                Ctrl.Location = New Point(bounds.X + originallocation.X, bounds.Y + originallocation.Y)
            End If
        End If
    End Sub


    Private yIndexValue As Integer
    Public Property YIndex() As Integer Implements IKListItem.YIndex
        Get
            Return yIndexValue
        End Get
        Set(ByVal value As Integer)
            yIndexValue = value
        End Set
    End Property

    ''' <summary>
    ''' Dispose only sets this flag. The hosted control is not disposed here.
    ''' </summary>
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
    ''' Leaves DoScroll untouched, so the list decides whether to scroll.
    ''' </summary>
    Public Sub OnMouseDown(ByVal X As Integer, ByVal Y As Integer, ByRef DoScroll As Boolean) Implements IKListItem.OnMouseDown

    End Sub
    ''' <summary>
    ''' Releases are handled by the hosted control itself.
    ''' </summary>
    Public Sub OnMouseUp(ByVal X As Integer, ByVal Y As Integer, ByVal IsSamePoint As Boolean) Implements IKListItem.OnMouseUp

    End Sub
    Private _h As Integer
    Public Property Height() As Integer Implements IKListItem.Height
        Get
            Return _h
        End Get
        Set(ByVal value As Integer)
            _h = value
        End Set
    End Property
End Class
