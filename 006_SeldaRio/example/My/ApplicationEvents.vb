Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Errors that nothing handles are shown by SeldaRio's dialog and end the program.
        ''' </summary>
        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            SeldaRio.Logging.LoggingForms.SetUpDefaultErrorDialogs()
        End Sub

    End Class

End Namespace
