Imports Ascend.Windows.Forms

''' <summary>
''' A window's title bar: Image and Title on a gradient, a close button that raises
''' Close_MouseClick and, unless OverrideAutoEvent_Close, closes the parent form. While Moveable,
''' dragging the bar moves the parent form.
''' </summary>
Public Class DLWindowTitle
    Inherits GradientPanel

    ''' <summary>
    ''' Raised before the automatic close, so a handler can set OverrideAutoEvent_Close to True and
    ''' stop that same click from closing the form.
    ''' </summary>
    Public Event Close_MouseClick(sender As Object, e As MouseEventArgs)

    ''' <summary>
    ''' Docked right, it takes the 24 pixels that OnPaint subtracts from the title rectangle.
    ''' </summary>
    Private WithEvents lblClose As New Label With {.Text = "X", .TextAlign = ContentAlignment.MiddleCenter, .Dock = DockStyle.Right, .Width = 24, .Cursor = Cursors.Hand, .BackColor = Color.Transparent}
    Private _title As String = ""
    Private _dragStart As Point

    Public Property AlphaAnimation As Boolean
    Public Property AnchorInParentWindow As Boolean
    Public Property AntiAlias As Boolean
    Public Property ButtonsHighlightGradientHighColor As Color
    Public Property ButtonsHighlightGradientLowColor As Color
    Public Property ControlsAlphaLevel As Integer = 255
    Public Property Curve As Integer
    Public Property debugReset As Boolean
    Public Property DynamicIconSize As Boolean
    Public Property DynamicTitleSize As Boolean
    Public Property Icon As Icon
    Public Property IconMouseOver As Icon
    Public Property Icons3D As Boolean
    Public Property Image As Image
    Public Property IsDockingWindow As Boolean
    Public Property MaxButtonEnabled As Boolean
    Public Property MaxButtonVisible As Boolean
    Public Property MinButtonVisible As Boolean
    Public Property Moveable As Boolean
    Public Property OverrideAutoEvent_Close As Boolean
    Public Property PanelAlphaLevel As Integer = 255
    Public Property ShadeButtonVisible As Boolean
    Public Property ShowBorder As Boolean
    Public Property TitleFont As Font
    Public Property TitleForeColor As Color = Color.Black
    Public Property TopMostPreview As Boolean
    Public Property WindowMenu As ContextMenuStrip
    Public Property WindowMenuButtonVisible As Boolean
    Public Property WindowState As FormWindowState

    Public Property Title As String
        Get
            Return _title
        End Get
        Set(value As String)
            _title = value
            ' Only Title repaints on change; Image, TitleFont and TitleForeColor are plain
            ' properties and show at the next paint.
            Invalidate()
        End Set
    End Property

    Public Property CloseButtonVisible As Boolean
        Get
            Return lblClose.Visible
        End Get
        Set(value As Boolean)
            lblClose.Visible = value
        End Set
    End Property

    Public Sub New()
        Controls.Add(lblClose)
    End Sub

    Private Sub lblClose_MouseClick(sender As Object, e As MouseEventArgs) Handles lblClose.MouseClick
        RaiseEvent Close_MouseClick(Me, e)
        ' FindForm finds the form at any nesting depth, not only a direct parent.
        If Not OverrideAutoEvent_Close AndAlso FindForm() IsNot Nothing Then FindForm().Close()
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        _dragStart = e.Location
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If Moveable AndAlso e.Button = MouseButtons.Left AndAlso FindForm() IsNot Nothing Then
            ' For example, pressed at (50,10) and moved to (60,12), the form moves 10 right and 2
            ' down. The bar moves with the form, so each new point is measured against the same
            ' press point.
            FindForm().Location += New Size(e.X - _dragStart.X, e.Y - _dragStart.Y)
        End If
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim left = 4
        If Image IsNot Nothing Then
            ' The image is a square Height - 4 pixels wide at (4,2). With Height 24 it is 20 by
            ' 20, and the text starts at 28.
            e.Graphics.DrawImage(Image, New Rectangle(left, 2, Height - 4, Height - 4))
            left += Height
        End If
        ' Width 200 with text from 28 leaves 200 - 28 - 24 = 148 pixels. Math.Max stops a negative
        ' width on a narrow bar, and EndEllipsis trims long titles.
        TextRenderer.DrawText(e.Graphics, _title, If(TitleFont, Font), New Rectangle(left, 0, Math.Max(0, Width - left - lblClose.Width), Height),
                              TitleForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis)
    End Sub

End Class
