' Measures text width with GDI+ MeasureString on a throwaway 1x1 bitmap's Graphics, then converts
' the fractional width to an Integer.
Imports System.Drawing

Namespace Strings
  Public Class StringTools
    Public Shared Function MeasureStringWidth(ByVal text As String, ByVal Font As Font) As Integer
      Dim bm As New Bitmap(1, 1, Imaging.PixelFormat.Format32bppArgb)
      Dim G As Graphics = Graphics.FromImage(bm)
      Dim size As SizeF = G.MeasureString(text, Font)
      G.Dispose()
      bm.Dispose()
      ' CInt rounds to the nearest whole number.
      Return CInt(size.Width)
    End Function

  End Class

End Namespace
