Namespace BatchXpert.DataBase.BatchConfiguration.ControlModules
''' <summary>
''' A control module of a PLC, one row of its module type's table (BC_ACT, BC_DIN, ...); Parent
''' is its PLC. A column that the type's table lacks reads as empty.
''' </summary>
Public MustInherit Class DatabaseControlModuleBase
    Inherits BatchConfigObject

    Private Shared ReadOnly Types As New Dictionary(Of String, EnumControlModules) From {
        {"BC_ACT", EnumControlModules.Act}, {"BC_DIN", EnumControlModules.DIn}, {"BC_AIN", EnumControlModules.AIn}, {"BC_PID", EnumControlModules.PID},
        {"BC_COUNTER", EnumControlModules.Counter}, {"BC_MSG", EnumControlModules.Msg}, {"BC_SWITCH", EnumControlModules.Switch}, {"BC_VALUES", EnumControlModules.ValX},
        {"BC_POLYGON", EnumControlModules.Polygon}, {"BC_MM", EnumControlModules.MM}, {"BC_FC", EnumControlModules.FC}}

    ''' <summary>The type of the module, from its table.</summary>
    Public ReadOnly Property ModuleType As EnumControlModules
        Get
            Return Types(Data.Table.TableName)
        End Get
    End Property

    ''' <summary>The description of the module in the first language (TEXT_0).</summary>
    Public ReadOnly Property Description As String
        Get
            Return Text("TEXT_0")
        End Get
    End Property

    ''' <summary>The tag of the module (CODE).</summary>
    Public ReadOnly Property Symbol As String
        Get
            Return Text("CODE")
        End Get
    End Property
    Public ReadOnly Property Comment As String
        Get
            Return Text("COMMENT")
        End Get
    End Property
    Public ReadOnly Property IOAddress As String
        Get
            Return Text("IO_ADRESS")
        End Get
    End Property
    Public ReadOnly Property StationName As String
        Get
            Return Text("STATION_NAME")
        End Get
    End Property
    Public ReadOnly Property StationAddress As String
        Get
            Return Text("STATION_ADRESS")
        End Get
    End Property
    Public ReadOnly Property EngineeringUnit As String
        Get
            Return Text("BC_ENG_UNIT_TEXT")
        End Get
    End Property
    Public ReadOnly Property IoType As EnumControlModuleIOType
        Get
            Return If(Text("IO_TYPE") = "", EnumControlModuleIOType.NoCategory, CType(CInt(Data("IO_TYPE")), EnumControlModuleIOType))
        End Get
    End Property

    ''' <summary>The module of the given number of a PLC; throws when there is none.</summary>
    Protected Shared Function Find(Of T As {DatabaseControlModuleBase, New})(ByVal bc As BatchConfig, ByVal table As String, ByVal no As Integer, ByVal plcNo As Integer) As T
        Return Read(Of T)(bc, Nothing, table, String.Format("NO = {0} AND BC_PLC_NO = {1}", no, plcNo)).Single
    End Function

    ''' <summary>The units the module is assigned to (BC_UNIT_CM), on any PLC.</summary>
    Public Function GetUnits() As List(Of Unit)
        Dim type As String = Data.Table.TableName.Substring(3)
        Dim units As New List(Of Unit)
        For Each link In BatchConfig.Rows("BC_UNIT_CM", String.Format("MOD_PLC_NO = {0} AND MOD_NO = {1} AND MOD_TYPE = '{2}'", Data("BC_PLC_NO"), No, type), "UNIT_PLC_NO, UNIT_NO")
            units.AddRange(Read(Of Unit)(BatchConfig, Nothing, "BC_UNITS", String.Format("BC_PLC_NO = {0} AND NO = {1}", link("UNIT_PLC_NO"), link("UNIT_NO"))))
        Next
        Return units
    End Function
End Class

Public Class Act
    Inherits DatabaseControlModuleBase

    Public ReadOnly Property FBa1 As String
        Get
            Return Text("FBA1_IO_ADRESS")
        End Get
    End Property
    Public ReadOnly Property FBa2 As String
        Get
            Return Text("FBA2_IO_ADRESS")
        End Get
    End Property
    ''' <summary>The switching count after which maintenance is due.</summary>
    Public ReadOnly Property SwitchCount As Integer
        Get
            Return If(Text("MAINT_SW") = "", 0, CInt(Data("MAINT_SW")))
        End Get
    End Property
    ''' <summary>The running time after which maintenance is due.</summary>
    Public ReadOnly Property RunningTime As Double
        Get
            Return If(Text("MAINT_RUNTIME") = "", 0, CDbl(Data("MAINT_RUNTIME")))
        End Get
    End Property
End Class

Public Class DIn
    Inherits DatabaseControlModuleBase
End Class

Public Class AIn
    Inherits DatabaseControlModuleBase

    Public Shared Function GetModule(ByVal bc As BatchConfig, ByVal no As Integer, ByVal plcNo As Integer) As AIn
        Return Find(Of AIn)(bc, "BC_AIN", no, plcNo)
    End Function
End Class

Public Class PID
    Inherits DatabaseControlModuleBase

    Public Shared Function GetModule(ByVal bc As BatchConfig, ByVal no As Integer, ByVal plcNo As Integer) As PID
        Return Find(Of PID)(bc, "BC_PID", no, plcNo)
    End Function
End Class

Public Class Counter
    Inherits DatabaseControlModuleBase

    Public Shared Function GetModule(ByVal bc As BatchConfig, ByVal no As Integer, ByVal plcNo As Integer) As Counter
        Return Find(Of Counter)(bc, "BC_COUNTER", no, plcNo)
    End Function
End Class

Public Class Msg
    Inherits DatabaseControlModuleBase
End Class

Public Class Switch
    Inherits DatabaseControlModuleBase
End Class

Public Class Value
    Inherits DatabaseControlModuleBase
End Class

Public Class PolygonTable
    Inherits DatabaseControlModuleBase
End Class

Public Class MM
    Inherits DatabaseControlModuleBase
End Class

Public Class FC
    Inherits DatabaseControlModuleBase

    Public Shared Function GetModule(ByVal bc As BatchConfig, ByVal no As Integer, ByVal plcNo As Integer) As FC
        Return Find(Of FC)(bc, "BC_FC", no, plcNo)
    End Function
End Class
End Namespace
