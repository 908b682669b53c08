' Shared helpers that return new 32-bit ARGB bitmaps, which the caller owns. CaptureForm renders a
' single form with DrawToBitmap. CaptureScreenshot copies the primary screen and can draw the
' current cursor at its position. CaptureAllForms takes that screenshot and paints every pixel
' outside the bounds of the application's open forms with a brush.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Imaging

Namespace Printing
Public Class ScreenShotProvider

    Public Shared Function CaptureForm(ByVal form As Form) As Bitmap
        Dim bmp As New Bitmap(form.Width, form.Height, PixelFormat.Format32bppArgb)
        ' Uses the form's outer size, so the title bar and borders are included.
        form.DrawToBitmap(bmp, New Rectangle(0, 0, form.Width, form.Height))
        Return bmp
    End Function

    Public Shared Function CaptureScreenshot() As Bitmap
        Return CaptureScreenshot(False)
    End Function

    Public Shared Function CaptureScreenshot(ByVal includeCursor As Boolean) As Bitmap
        Dim bmp As New Bitmap(Screen.PrimaryScreen.Bounds.Width, Screen.PrimaryScreen.Bounds.Height, PixelFormat.Format32bppArgb)
        Dim g As Graphics = Graphics.FromImage(bmp)
        g.CopyFromScreen(Screen.PrimaryScreen.Bounds.X, Screen.PrimaryScreen.Bounds.Y, 0, 0, Screen.PrimaryScreen.Bounds.Size, CopyPixelOperation.SourceCopy)
        If includeCursor Then
            Dim cur As New Rectangle(Cursor.Position, Cursor.Current.Size)
            Cursor.Current.Draw(g, cur)

        End If
        g.Dispose()
        Return bmp
    End Function

    Public Shared Function CaptureAllForms() As Bitmap
        Return CaptureAllForms(Brushes.White, False)
    End Function

    Public Shared Function CaptureAllForms(ByVal includeCursor As Boolean) As Bitmap
        Return CaptureAllForms(Brushes.White, includeCursor)
    End Function

    ''' <summary>
    ''' Everything outside the application's open forms is painted with fillingBrush. Bounds
    ''' are used directly as bitmap coordinates, so forms on other screens leave no gap.
    ''' </summary>
    Public Shared Function CaptureAllForms(ByVal fillingBrush As Brush, ByVal includeCursor As Boolean) As Bitmap
        ' The cursor is drawn before the fill, so a cursor lying outside every form gets painted
        ' over.
        Dim res As Bitmap = CaptureScreenshot(includeCursor)
        ' The region starts as the whole bitmap. Each form's rectangle is cut out, so FillRegion
        ' paints only what remains.
        Dim reg As New Region(New Rectangle(0, 0, res.Width, res.Height))
        For Each frm As Form In Application.OpenForms
            reg.Exclude(frm.Bounds)
        Next
        Dim g As Graphics = Graphics.FromImage(res)
        g.FillRegion(fillingBrush, reg)
        g.Dispose()
        reg.Dispose()
        Return res
    End Function
End Class
End Namespace
