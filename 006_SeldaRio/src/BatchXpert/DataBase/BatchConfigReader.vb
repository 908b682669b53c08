Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration

Namespace BatchXpert.DataBase
''' <summary>
''' Reads the plant model of a BatchConfig database: PLCs, batch areas and enumerations.
''' </summary>
Public Class BatchConfigReader

    Private ReadOnly _bc As BatchConfig

    Public Sub New(ByVal bc As BatchConfig)
        _bc = bc
    End Sub

    Public Function GetPLCs() As List(Of BatchConfiguration.PLC)
        Return BatchConfigObject.Read(Of BatchConfiguration.PLC)(_bc, Nothing, "BC_PLC", "")
    End Function

    Public Function GetBatchAreas() As List(Of BatchArea)
        Return BatchConfigObject.Read(Of BatchArea)(_bc, Nothing, "BC_AREAS", "")
    End Function

    Public Function GetEnumerations() As List(Of Enumeration)
        Return BatchConfigObject.Read(Of Enumeration)(_bc, Nothing, "BC_ENUMERATIONS", "")
    End Function

    Public Function GetEnumerationValues(ByVal enumNo As Integer) As List(Of EnumerationValue)
        Return BatchConfigObject.Read(Of EnumerationValue)(_bc, Nothing, "BC_ENUMS", "ENUM_NO = " & enumNo, "VALUE")
    End Function
End Class
End Namespace
