Namespace BatchXpert.DataBase
''' <summary>
''' The names of the control module types: the short name (Act, DIn, ...) and the table of each.
''' </summary>
Public Class ControlModuleNameConverter

    Public Shared Function GetShortModuleNameOf(ByVal moduleType As EnumControlModules) As String
        Select Case moduleType
            Case EnumControlModules.Act : Return "Act"
            Case EnumControlModules.DIn : Return "DIn"
            Case EnumControlModules.AIn : Return "AIn"
            Case EnumControlModules.PID : Return "PID"
            Case EnumControlModules.Counter : Return "Cnt"
            Case EnumControlModules.Msg : Return "Msg"
            Case EnumControlModules.Switch : Return "Switch"
            Case EnumControlModules.ValX : Return "ValX"
            Case EnumControlModules.Polygon : Return "Polygon"
            Case EnumControlModules.MM : Return "MM"
            Case EnumControlModules.FC : Return "FC"
            Case EnumControlModules.Unit : Return "Units"
        End Select
        Throw New ArgumentException("No control module type: " & moduleType.ToString)
    End Function

    ''' <summary>The name of a module in the HMI, e.g. PLC01_AIn0007 for analog input 7 of PLC 1.</summary>
    Public Shared Function GetStandardModlueString(ByVal moduleType As EnumControlModules, ByVal moduleNo As Integer, ByVal plcNo As Integer) As String
        Return String.Format("PLC{0:00}_{1}{2:0000}", plcNo, GetShortModuleNameOf(moduleType), moduleNo)
    End Function
End Class

Public Class ControlModuleTableNameConverter

    ''' <summary>The BatchConfig table of the type: BC_ and its short name, but BC_COUNTER and BC_VALUES.</summary>
    Public Shared Function GetDataBaseTableName(ByVal moduleType As EnumControlModules) As String
        If moduleType = EnumControlModules.Counter Then Return "BC_COUNTER"
        If moduleType = EnumControlModules.ValX Then Return "BC_VALUES"
        Return "BC_" & ControlModuleNameConverter.GetShortModuleNameOf(moduleType).ToUpper
    End Function
End Class
End Namespace
