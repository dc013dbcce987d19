' Stand-in for Ascend's Windows Forms controls, an outside library that no registry serves: a
' panel painted with a two-colour gradient, and the border and corner values its users set.
Imports System.Drawing.Drawing2D

Namespace Ascend
    Public Class Border
        Public Property Width As Integer
        Public Sub New(width As Integer)
            Me.Width = width
        End Sub
    End Class

    Public Class BorderColor
        Public Property Color As Color
        Public Sub New(color As Color)
            Me.Color = color
        End Sub
    End Class

    Public Class CornerRadius
        Public Property Radius As Integer
        Public Sub New(radius As Integer)
            Me.Radius = radius
        End Sub
    End Class
End Namespace

Namespace Ascend.Windows.Forms
    Public Enum RenderMode
        Normal = 0
        System = 1
        Professional = 2
    End Enum

    Public Class GradientPanel
        Inherits Panel

        Private _low As Color = SystemColors.ControlLight
        Private _high As Color = SystemColors.Control

        Public Property RenderMode As RenderMode
        Public Property GradientMode As LinearGradientMode = LinearGradientMode.Vertical

        Public Property GradientLowColor As Color
            Get
                Return _low
            End Get
            Set(value As Color)
                _low = value
                Invalidate()
            End Set
        End Property

        Public Property GradientHighColor As Color
            Get
                Return _high
            End Get
            Set(value As Color)
                _high = value
                Invalidate()
            End Set
        End Property

        Public Sub New()
            SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor, True)
        End Sub

        Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
            If Width <= 0 OrElse Height <= 0 OrElse _high.A = 0 OrElse _low.A = 0 Then
                MyBase.OnPaintBackground(e)
                Return
            End If
            Using brush As New LinearGradientBrush(ClientRectangle, _high, _low, GradientMode)
                e.Graphics.FillRectangle(brush, ClientRectangle)
            End Using
        End Sub
    End Class
End Namespace
