' Adds save and mail actions to an exception dialog, each reporting the dialog's Exception through
' a new ExceptionReportGenerator. Each handler catches its own failure and shows it in a message
' box, so an error in reporting never escapes the click.
Imports SeldaRio.Diagnostics
Imports SeldaRio.Localization

Namespace Forms
''' <summary>
''' Extended Exception Dialog (added Save to disk)
''' </summary>
''' <remarks>Integrates the Send by Mail functionality of the ExceptionReportGenerator</remarks>
Public Class ExtendedExceptionDialog
    Private Sub ButtonSaveToDisk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSaveToDisk.Click
        Try
            Dim RepGen As New ExceptionReportGenerator
            Dim FileName As String = RepGen.DefaultExrepFileName
            RepGen.SaveToDisk(Exception, FileName)
            ' The message is built from the generator's default file name, so the user sees which
            ' file was written.
            MsgBox(ExceptionSavedMessage.ToString(FileName), , Nothing)
        Catch Exc As Exception
            MsgBox(Exc.Message, , Nothing)
        End Try
    End Sub

    Private Sub ButtonSendByMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSendByMail.Click
        Try
            Dim RepGen As New ExceptionReportGenerator
            RepGen.SendByEMail(Exception, "reports@mail.example")
            MsgBox("Report Sent", , Nothing)
        Catch Exc As Exception
            ' A failed send shows the full exception text, stack trace included, whereas a failed
            ' save shows only the message.
            MsgBox(Exc.ToString, , Nothing)
        End Try
    End Sub
End Class
End Namespace
