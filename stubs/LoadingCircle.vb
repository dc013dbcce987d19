' Stand-in for MRG's LoadingCircle control, an outside library that no registry serves: a
' spinning wait mark of spokes that turns while Active.
Namespace MRG.Controls.UI
    Public Class LoadingCircle
        Inherits Control

        Public Enum StylePresets
            Custom = 0
        End Enum

        Private WithEvents _timer As New Timer With {.Interval = 80}
        Private _angle As Integer

        ''' <summary>
        ''' Setting a preset does nothing in this stub, and Custom is its only value, whereas the
        ''' real control offers several presets that each set the radii, spoke count and spoke
        ''' thickness together.
        ''' </summary>
        Public Property StylePreset As StylePresets
        Public Property InnerCircleRadius As Integer = 8
        Public Property OuterCircleRadius As Integer = 10
        Public Property NumberSpoke As Integer = 12
        Public Property SpokeThickness As Integer = 4
        ''' <summary>Milliseconds between two steps.</summary>
        Public Property RotationSpeed As Integer
            Get
                Return _timer.Interval
            End Get
            Set(value As Integer)
                _timer.Interval = Math.Max(1, value)
            End Set
        End Property

        Public Property Active As Boolean
            Get
                Return _timer.Enabled
            End Get
            Set(value As Boolean)
                _timer.Enabled = value
                Invalidate()
            End Set
        End Property

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, True)
        End Sub

        Private Sub _timer_Tick(sender As Object, e As EventArgs) Handles _timer.Tick
            _angle = (_angle + 1) Mod Math.Max(1, NumberSpoke)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim center As New PointF(Width / 2.0F, Height / 2.0F)
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            For i = 0 To NumberSpoke - 1
                Dim a = 2 * Math.PI * ((i + _angle) Mod NumberSpoke) / NumberSpoke
                Dim shade = CInt(255 * (i + 1) / NumberSpoke)
                Using pen As New Pen(Color.FromArgb(shade, ForeColor), SpokeThickness) With {.StartCap = Drawing2D.LineCap.Round, .EndCap = Drawing2D.LineCap.Round}
                    e.Graphics.DrawLine(pen, center.X + CSng(InnerCircleRadius * Math.Cos(a)), center.Y + CSng(InnerCircleRadius * Math.Sin(a)),
                                        center.X + CSng(OuterCircleRadius * Math.Cos(a)), center.Y + CSng(OuterCircleRadius * Math.Sin(a)))
                End Using
            Next
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _timer.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class
End Namespace
