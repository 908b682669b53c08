Namespace BatchXpert.Forms
''' <summary>
''' The logos of the integrator and of the plant, read from "IntegratorLogo.png" and
''' "SystemLogo.png" in the Branding folder beside the program; Nothing when the file is missing.
''' </summary>
Public Class Branding

    Public Shared Function TryGetIntegratorLogo() As Image
        Return TryLoad("IntegratorLogo.png")
    End Function

    Public Shared Function TryGetSystemLogo() As Image
        Return TryLoad("SystemLogo.png")
    End Function

    Private Shared Function TryLoad(ByVal name As String) As Image
        Dim file As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Branding", name)
        If Not IO.File.Exists(file) Then Return Nothing
        Return Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(file)))
    End Function
End Class
End Namespace
