''' <summary>A size grip: dragging it resizes the form that holds it.</summary>
Public Class DLWindowResizer
    Inherits Control

    ''' <summary>
    ''' Press point in grip coordinates; every move measures its offset from this point.
    ''' </summary>
    Private _dragStart As Point

    Public Sub New()
        Size = New Size(16, 16)
        Cursor = Cursors.SizeNWSE
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        _dragStart = e.Location
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        Dim target As Control = If(FindForm(), Parent)
        If e.Button = MouseButtons.Left AndAlso target IsNot Nothing Then
            ' For example, a 400-wide form pressed at x 5 and dragged to x 25 becomes 420 wide;
            ' Math.Max keeps each side at least MinimumSize.
            target.Size = New Size(Math.Max(target.MinimumSize.Width, target.Width + e.X - _dragStart.X),
                                   Math.Max(target.MinimumSize.Height, target.Height + e.Y - _dragStart.Y))
        End If
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        ControlPaint.DrawSizeGrip(e.Graphics, BackColor, ClientRectangle)
    End Sub

End Class
