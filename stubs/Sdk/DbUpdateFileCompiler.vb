' Stand-in for the BatchXpert SDK's "BatchXpert DB Update File Compiler.exe", a host program that
' cannot be had here: it only opens its window, so the engineering tool's button has a program to start.
Module DbUpdateFileCompiler
    Sub Main()
        Application.Run(New Form With {.Text = "BatchXpert DB Update File Compiler (stand-in)", .Width = 420, .Height = 120})
    End Sub
End Module
