Imports SeldaRio.Diagnostics

Namespace Library
    Public Class ExceptionReportTests

        <Fact>
        Public Sub SavedReportLoadsBackWithItsException()
            Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".exrep")
            Dim generator As New ExceptionReportGenerator()
            ' GatherData needs an entry assembly, which the test host lacks; the report is filled here.
            Dim saved As New ExceptionReport()
            Try
                Throw New InvalidOperationException("disk full")
            Catch ex As Exception
                saved.Exception = ex
            End Try
            generator.SaveToDisk(saved, file)
            Try
                Dim report As ExceptionReport = generator.LoadFromDisk(file)
                Assert.IsType(Of InvalidOperationException)(report.Exception)
                Assert.Equal("disk full", report.Exception.Message)
            Finally
                IO.File.Delete(file)
            End Try
        End Sub

    End Class
End Namespace
