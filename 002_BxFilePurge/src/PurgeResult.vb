''' <summary>
''' What a purge action deleted.
''' </summary>
Public Class PurgeResult
    Public Property DeletedFiles As Integer
    Public Property DeletedBytes As Long
End Class
