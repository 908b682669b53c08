Imports SeldaRio.XML
Imports SeldaRio.Printing.PrintScreen
Imports SeldaRio.Extensions
Imports System.IO
Imports System.Net
Imports System.Net.Mail

Namespace Diagnostics
Public Class ExceptionReportGenerator

    Public ReadOnly Property DefaultExrepFileName() As String
        Get
            ' BaseDirectory ends with a separator, so the folder name can be appended directly.
            ' The time is written without separators that file names cannot hold.
            ' No extension is added. Reports made within the same second get the same name, so a
            ' later save overwrites an earlier one.
            Return AppDomain.CurrentDomain.BaseDirectory & "ExceptionReports\" & IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName) & "_" & Now.ToString("yyyy-MM-dd_HH-mm-ss")
        End Get
    End Property

    Public Function SaveToDisk(ByVal Exception As Exception) As ExceptionReport
        Return SaveToDisk(Exception, DefaultExrepFileName)
    End Function

    Public Function SaveToDisk(ByVal report As ExceptionReport) As ExceptionReport
        SaveToDisk(report, DefaultExrepFileName)
        Return report
    End Function

    Public Function SaveToDisk(ByVal Exception As Exception, ByVal FileName As String) As ExceptionReport
        Dim Report As New ExceptionReport
        Report.GatherData(Exception)
        SaveToDisk(Report, FileName)
        Return Report
    End Function

    Public Sub SaveToDisk(ByVal report As ExceptionReport, ByVal FileName As String)
        Dim XMLSerializer As New XMLDocumentSerializer()
        Dim ExrepFile As New FileInfo(FileName)
        ' Creates the ExceptionReports folder on first use and does nothing if it already exists.
        ExrepFile.Directory.Create()
        XMLSerializer.SerializeToXMLDocument(report, "Root").Save(ExrepFile.FullName)
    End Sub

    Public Function LoadFromDisk(ByVal FileName As String) As ExceptionReport
        Dim XMLSerializer As New XMLDocumentSerializer()
        Dim doc As New System.Xml.XmlDocument()
        doc.Load(FileName)
        ' The root name must match the one used when saving.
        Return XMLSerializer.Deserialize(doc, "Root")
    End Function

    Public Sub SendByEMail(ByVal Exception As Exception)
        SendByEMail(Exception, "error.reports@vendor.example")
    End Sub

    Public Sub SendByEMail(ByVal Exception As Exception, ByVal MailDirection As String)
        Dim Report As New ExceptionReport
        Report.GatherData(Exception)

        Dim Mes As New MailMessage()
        Mes.From = New MailAddress("error.reports@vendor.example")
        Mes.To.Add(New MailAddress(MailDirection))
        ' Report.Exception must not be Nothing here.
        Mes.Subject = Report.ApplicationInfo.Title & ": " & Report.Exception.GetType().Name
        Mes.Body = Report.Exception.ToString()

        ' Create ECR
        Dim ECRPath As String = DefaultExrepFileName
        ' The attachment comes from a separate capture taken at this point, not from Report.
        SaveToDisk(Exception, ECRPath)
        ' The file has to exist before the attachment is created, which is why it is saved first.
        Mes.Attachments.Add(New Attachment(ECRPath))

        ' The system.net/mailSettings/smtp section of the program's configuration file, when it
        ' names a host, sets the server instead. The account's user name and password come only
        ' from that section's network element.
        Dim Mail As New SmtpClient()
        If String.IsNullOrEmpty(Mail.Host) Then
            Mail.Host = "smtp.gmx.com"
            Mail.Port = 25
            Mail.EnableSsl = True
        End If

        Mail.Send(Mes)
    End Sub


End Class
End Namespace
