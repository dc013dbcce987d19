Imports Ascend.Windows.Forms

''' <summary>
''' A gradient button showing Caption and Image. A click, or Enter when EnterActsLikeLeftClick,
''' raises ButtonClick; FlashAlphaAnimation makes it blink between its normal and highlight colours.
''' </summary>
Public Class DLAlphaButton
    Inherits GradientPanel

    ''' <summary>
    ''' Keyboard clicks carry a made-up left-button MouseEventArgs at (0,0) with one click, so
    ''' handlers must not rely on the position.
    ''' </summary>
    Public Event ButtonClick(sender As Object, e As MouseEventArgs)

    ''' <summary>
    ''' Each 500 ms tick flips the highlight, so one full blink, on and back off, takes one second.
    ''' WithEvents lets _flashTimer_Tick use Handles.
    ''' </summary>
    Private WithEvents _flashTimer As New Timer With {.Interval = 500}
    ''' <summary>
    ''' Mouse hover and the flash timer both set this one flag, and the painting code reads it to
    ''' choose the background and the text colour.
    ''' </summary>
    Private _highlighted As Boolean
    Private _caption As String = ""
    Private _image As Image

    Public Property ActiveGradientHighColor As Color
    Public Property ActiveGradientLowColor As Color
    Public Property ActiveOnClick As Boolean
    Public Property AlphaMax As Byte = 255
    Public Property AlphaMin As Byte = 180
    Public Property AlphaToolTip As ToolTip
    Public Property BorderColor As Ascend.BorderColor
    Public Property ButtonBorder As Ascend.Border
    Public Property ButtonFont As Font
    Public Property ButtonForeColor As Color = Color.Black
    Public Property ButtonForeColorHigh As Color = Color.Black
    Public Property CornerRadius As Ascend.CornerRadius
    Public Property debugReset As Boolean
    Public Property DialogResult As DialogResult
    Public Property dynamicFontSize As Boolean
    Public Property EnterActsLikeLeftClick As Boolean
    Public Property HighColorLumiance As Single
    Public Property HighlightBorder As Boolean
    Public Property HighlightGradientHighColor As Color = Color.White
    Public Property HighlightGradientLowColor As Color = Color.DodgerBlue
    Public Property ImageAlign As ContentAlignment = ContentAlignment.MiddleLeft
    Public Property ImageHighlight As Image
    Public Property ImageMakeHighlightBlue As Boolean
    Public Property ImageMakeHighlightBright As Boolean
    Public Property ImageMakeHighlightGreen As Boolean
    Public Property ImageMakeHighlightRed As Boolean
    Public Property ImageMakeHighlightYellow As Boolean
    Public Property IsDynamicAnimationStep As Boolean
    Public Property LowColorLuminance As Single
    Public Property ShowBorderOnHighlight As Boolean
    Public Property TextAlign As ContentAlignment = ContentAlignment.MiddleCenter

    ''' <summary>
    ''' Setting the caption invalidates the control, so the new text is painted at the next paint.
    ''' </summary>
    Public Property Caption As String
        Get
            Return _caption
        End Get
        Set(value As String)
            _caption = value
            Invalidate()
        End Set
    End Property

    Public Property Image As Image
        Get
            Return _image
        End Get
        Set(value As Image)
            _image = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The flag is the timer's own Enabled state. Turning it off also clears the highlight, so a
    ''' blink stopped halfway does not leave the button lit, even while the mouse is over it.
    ''' </summary>
    Public Property FlashAlphaAnimation As Boolean
        Get
            Return _flashTimer.Enabled
        End Get
        Set(value As Boolean)
            _flashTimer.Enabled = value
            If Not value Then SetHighlight(False)
        End Set
    End Property

    Public Sub New()
        ' Selectable lets the button take focus and receive keys. UserPaint together with
        ' AllPaintingInWmPaint makes the background and the foreground paint in one WM_PAINT pass.
        SetStyle(ControlStyles.Selectable Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint, True)
        TabStop = True
        Cursor = Cursors.Hand
    End Sub

    ''' <summary>
    ''' This is the single place that changes the highlight, and it always repaints.
    ''' </summary>
    Private Sub SetHighlight(value As Boolean)
        _highlighted = value
        Invalidate()
    End Sub

    Private Sub _flashTimer_Tick(sender As Object, e As EventArgs) Handles _flashTimer.Tick
        SetHighlight(Not _highlighted)
    End Sub

    ''' <summary>
    ''' Hover and the timer write the same flag, so while flashing, the next tick may turn a hover
    ''' highlight off.
    ''' </summary>
    Protected Overrides Sub OnMouseEnter(e As EventArgs)
        MyBase.OnMouseEnter(e)
        SetHighlight(True)
    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        SetHighlight(False)
    End Sub

    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        ' Disabled buttons and right or middle clicks raise nothing.
        If Enabled AndAlso e.Button = MouseButtons.Left Then RaiseEvent ButtonClick(Me, e)
    End Sub

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        ' Space reaches OnKeyDown on its own. Enter does so only because IsInputKey below claims
        ' it; otherwise the form would treat Enter as a dialog key.
        If EnterActsLikeLeftClick AndAlso Enabled AndAlso (e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Space) Then
            RaiseEvent ButtonClick(Me, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        End If
    End Sub

    Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
        Return keyData = Keys.Enter OrElse MyBase.IsInputKey(keyData)
    End Function

    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
        ' When highlighted, the base class background is skipped, and the two highlight colours
        ' are painted using the panel's own GradientMode.
        If _highlighted Then
            Using brush As New Drawing2D.LinearGradientBrush(ClientRectangle, HighlightGradientHighColor, HighlightGradientLowColor, GradientMode)
                e.Graphics.FillRectangle(brush, ClientRectangle)
            End Using
        Else
            MyBase.OnPaintBackground(e)
        End If
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim textArea = ClientRectangle
        If _image IsNot Nothing Then
            ' The image is drawn square, with its height capped 4 px below the button's height.
            ' Example: a 32 px image on a 24 px button gives side 20, drawn at top (24-20)\2 = 2.
            Dim side = Math.Min(_image.Height, Height - 4)
            ' The image is centred only when ImageAlign is MiddleCenter and there is no caption;
            ' otherwise it sits 4 px from the left. Example: Width 100 and side 20 give left 40
            ' when centred.
            Dim left = If(ImageAlign = ContentAlignment.MiddleCenter AndAlso _caption = "", (Width - side) \ 2, 4)
            e.Graphics.DrawImage(_image, New Rectangle(left, (Height - side) \ 2, side, side))
            ' A left-placed image pushes the text to its right: with Width 100 and side 20, the
            ' text box starts at x 26 and is 72 wide. The Max keeps the width from going negative
            ' on very narrow buttons.
            If left = 4 Then textArea = New Rectangle(side + 6, 0, Math.Max(0, Width - side - 8), Height)
        End If
        ' Only MiddleRight and MiddleLeft map to their sides; every other ContentAlignment value
        ' is centred horizontally, and text is always centred vertically.
        Dim flags = TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak Or
                    If(TextAlign = ContentAlignment.MiddleRight, TextFormatFlags.Right, If(TextAlign = ContentAlignment.MiddleLeft, TextFormatFlags.Left, TextFormatFlags.HorizontalCenter))
        ' The text uses ButtonFont, or the control's Font when that is Nothing. It is grey when
        ' disabled, otherwise ButtonForeColorHigh when highlighted and ButtonForeColor when not.
        TextRenderer.DrawText(e.Graphics, _caption, If(ButtonFont, Font), textArea,
                              If(Enabled, If(_highlighted, ButtonForeColorHigh, ButtonForeColor), SystemColors.GrayText), flags)
        If ButtonBorder IsNot Nothing AndAlso ButtonBorder.Width > 0 Then
            Using pen As New Pen(If(BorderColor Is Nothing, SystemColors.ActiveCaption, BorderColor.Color), ButtonBorder.Width)
                ' Width - 1 and Height - 1 keep the right and bottom edges of the frame inside the
                ' client area.
                e.Graphics.DrawRectangle(pen, 0, 0, Width - 1, Height - 1)
            End Using
        End If
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' The timer is owned by the button and is released along with it.
        If disposing Then _flashTimer.Dispose()
        MyBase.Dispose(disposing)
    End Sub

End Class
