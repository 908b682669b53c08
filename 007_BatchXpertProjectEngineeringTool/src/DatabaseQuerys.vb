''' <summary>
''' Builds SELECT statements as strings for the caller to run. Each one reads every column of one
''' configuration table, filters on a number and sorts by NO. Eight of them filter on BC_PLC_NO,
''' while GetRecipes filters on BC_AREA_NO. The number is concatenated inside quotes, so
''' GetActuators(3) returns "Select * from BC_ACT Where BC_PLC_NO = '3' order by NO".
''' </summary>
Public Class DatabaseQuerys
    Public Shared Function GetActuators(ByVal PLC As Integer) As String
        Return "Select * from BC_ACT Where BC_PLC_NO = '" & PLC & "' order by NO"
    End Function
    Public Shared Function GetDigitalInputs(ByVal PLC As Integer) As String
        Return "Select * from BC_DIn Where BC_PLC_NO = '" & PLC & "' order by NO"
    End Function
    Public Shared Function GetAnalogInputs(ByVal PLC As Integer) As String
        Return "Select * from BC_AIn Where BC_PLC_NO = '" & PLC & "' order by NO"
    End Function
    Public Shared Function GetRegulators(ByVal PLC As Integer) As String
        Return "Select * from BC_PID Where BC_PLC_NO = '" & PLC & "' order by NO"
    End Function
    Public Shared Function GetCounters(ByVal PLC As Integer) As String
        Return "Select * from BC_COUNTER Where BC_PLC_NO = '" & PLC & "' order by NO"
    End Function
    Public Shared Function GetMessages(ByVal PLC As Integer) As String
        Return "Select * from BC_MSG Where BC_PLC_NO = '" & PLC & "' order by NO"
    End Function
    Public Shared Function GetUnits(ByVal PLC As Integer) As String
        Return "Select * from BC_UNITS Where BC_PLC_NO = '" & PLC & "' order by NO"
    End Function
    Public Shared Function GetRecipes(ByVal BatchArea As Integer) As String
        Return "Select * from BC_RECIPE_TEXT WHERE BC_AREA_NO = '" & BatchArea & "' order by NO"
    End Function
    Public Shared Function GetFrequencyConverters(ByVal PLC As Integer) As String
        Return "Select * from BC_FC Where BC_PLC_NO = '" & PLC & "' order by NO"
    End Function
End Class
