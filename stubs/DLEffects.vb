' Stand-in for GalteZa's DLEffects, an outside library that no registry serves: small drawing
' helpers for icons and colour fades.
Imports System.Drawing.Drawing2D

Namespace GalteZa.Effects
    Public Class DLEffects

        Private ReadOnly _wrapper As Common.DLProjectWrapper

        Public Sub New(wrapper As Common.DLProjectWrapper)
            _wrapper = wrapper
        End Sub

        ''' <summary>A copy of theImage with the number drawn in its lower right corner.</summary>
        Public Function embedNumberInIcon(theNumber As Integer, theImage As Image, backColor As Color, foreColor As Color) As Bitmap
            Dim result As New Bitmap(theImage)
            Using g = Graphics.FromImage(result), font As New Font(FontFamily.GenericSansSerif, Math.Max(5.0F, result.Height * 0.35F), FontStyle.Bold, GraphicsUnit.Pixel)
                g.SmoothingMode = SmoothingMode.AntiAlias
                Dim text = theNumber.ToString()
                Dim size = g.MeasureString(text, font)
                Dim box As New RectangleF(result.Width - size.Width - 1, result.Height - size.Height - 1, size.Width, size.Height)
                Using back As New SolidBrush(backColor), fore As New SolidBrush(foreColor)
                    g.FillRectangle(back, box)
                    g.DrawString(text, font, fore, box.Location)
                End Using
            End Using
            Return result
        End Function

        ''' <summary>One step of a fade from fromValue to toValue in the given number of steps.</summary>
        Public Function CalcColorDiff(fromValue As Byte, toValue As Byte, steps As Integer) As Byte
            Return CByte(fromValue + (CInt(toValue) - fromValue) \ Math.Max(1, steps))
        End Function

    End Class
End Namespace
