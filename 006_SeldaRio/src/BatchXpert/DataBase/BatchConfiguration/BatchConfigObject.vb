Namespace BatchXpert.DataBase.BatchConfiguration
''' <summary>
''' One row of a BatchConfig table as a part of the plant model, with the object it belongs to
''' (a class's area, a phase's class, ...).
''' </summary>
Public MustInherit Class BatchConfigObject

    Public ReadOnly Property BatchConfig As BatchConfig
    ''' <summary>The row of the object; its columns are the table's.</summary>
    Public ReadOnly Property Data As DataRow
    Public Overridable ReadOnly Property Parent As Object
        Get
            Return _Parent
        End Get
    End Property
    Private _Parent As Object

    Public ReadOnly Property No As Integer
        Get
            Return CInt(Data("NO"))
        End Get
    End Property

    ''' <summary>The NAME of the row, else its first text (TEXT_0) when it has one, else its CODE.</summary>
    Public ReadOnly Property Name As String
        Get
            If Data.Table.Columns.Contains("NAME") Then Return Convert.ToString(Data("NAME"))
            Return If(Text("TEXT_0"), Text("CODE"))
        End Get
    End Property

    ''' <summary>A text column of the row, Nothing when it is NULL or the table has no such column.</summary>
    Protected Function Text(ByVal column As String) As String
        If Not Data.Table.Columns.Contains(column) OrElse Data.IsNull(column) Then Return Nothing
        Return Convert.ToString(Data(column))
    End Function

    Public Overrides Function ToString() As String
        Return Name
    End Function

    Friend Shared Function Read(Of T As {BatchConfigObject, New})(ByVal bc As BatchConfig, ByVal parent As BatchConfigObject, ByVal table As String, ByVal filter As String, Optional ByVal sort As String = "NO") As List(Of T)
        Dim result As New List(Of T)
        For Each row In bc.Rows(table, filter, sort)
            Dim item As New T
            item._BatchConfig = bc
            item._Data = row
            item._Parent = parent
            result.Add(item)
        Next
        Return result
    End Function
End Class

Public Class PLC
    Inherits BatchConfigObject

    Public Shared Function GetPLC(ByVal bc As BatchConfig, ByVal no As Integer) As PLC
        Dim found = Read(Of PLC)(bc, Nothing, "BC_PLC", "NO = " & no)
        If found.Count = 0 Then Throw New ArgumentException(String.Format("PLC {0} does not exist", no))
        Return found(0)
    End Function

    Private Function Modules(Of T As {ControlModules.DatabaseControlModuleBase, New})(ByVal table As String) As List(Of T)
        Return Read(Of T)(BatchConfig, Me, table, "BC_PLC_NO = " & No)
    End Function

    Public Function GetActuators() As List(Of ControlModules.Act)
        Return Modules(Of ControlModules.Act)("BC_ACT")
    End Function
    Public Function GetDigitalInputs() As List(Of ControlModules.DIn)
        Return Modules(Of ControlModules.DIn)("BC_DIN")
    End Function
    Public Function GetAnalogInputs() As List(Of ControlModules.AIn)
        Return Modules(Of ControlModules.AIn)("BC_AIN")
    End Function
    Public Function GetRegulators() As List(Of ControlModules.PID)
        Return Modules(Of ControlModules.PID)("BC_PID")
    End Function
    Public Function GetCounters() As List(Of ControlModules.Counter)
        Return Modules(Of ControlModules.Counter)("BC_COUNTER")
    End Function
    Public Function GetMessages() As List(Of ControlModules.Msg)
        Return Modules(Of ControlModules.Msg)("BC_MSG")
    End Function
    Public Function GetSwitches() As List(Of ControlModules.Switch)
        Return Modules(Of ControlModules.Switch)("BC_SWITCH")
    End Function
    Public Function GetValues() As List(Of ControlModules.Value)
        Return Modules(Of ControlModules.Value)("BC_VALUES")
    End Function
    Public Function GetMaterialModules() As List(Of ControlModules.MM)
        Return Modules(Of ControlModules.MM)("BC_MM")
    End Function
    Public Function GetPolygonTables() As List(Of ControlModules.PolygonTable)
        Return Modules(Of ControlModules.PolygonTable)("BC_POLYGON")
    End Function
    Public Function GetFrequencyConverters() As List(Of ControlModules.FC)
        Return Modules(Of ControlModules.FC)("BC_FC")
    End Function
    Public Function GetUnits() As List(Of Unit)
        Return Read(Of Unit)(BatchConfig, Me, "BC_UNITS", "BC_PLC_NO = " & No)
    End Function
End Class

Public Class BatchArea
    Inherits BatchConfigObject

    Public Function GetClasses() As List(Of [Class])
        Return Read(Of [Class])(BatchConfig, Me, "BC_CLASSES", "BC_AREA_NO = " & No)
    End Function

    Public Function GetRecipes() As List(Of Recipe)
        Return New RecipeReader(BatchConfig).GetRecipes(Me)
    End Function
End Class

Public Class [Class]
    Inherits BatchConfigObject

    Public Function GetPhases() As List(Of Phase)
        Return Read(Of Phase)(BatchConfig, Me, "BC_PHASES", "BC_CLASS_NO = " & No)
    End Function

    Public Function GetProperties() As List(Of [Property])
        Return Read(Of [Property])(BatchConfig, Me, "BC_PROPERTIES", "BC_CLASS_NO = " & No)
    End Function

    Public ReadOnly Property Units As List(Of Unit)
        Get
            Return GetUnits()
        End Get
    End Property

    Public Function GetUnits() As List(Of Unit)
        Return Read(Of Unit)(BatchConfig, Me, "BC_UNITS", "BC_CLASS_NO = " & No)
    End Function
End Class

''' <summary>A phase of a class; NO counts within the class, ID is unique.</summary>
Public Class Phase
    Inherits BatchConfigObject

    Public ReadOnly Property ID As Integer
        Get
            Return CInt(Data("ID"))
        End Get
    End Property

    Public Function GetParameters() As List(Of Parameter)
        Return Read(Of Parameter)(BatchConfig, Me, "BC_PARAMS", String.Format("BC_CLASS_NO = {0} AND BC_PHASE_NO = {1}", Data("BC_CLASS_NO"), No))
    End Function

    Public ReadOnly Property Parameters As List(Of Parameter)
        Get
            Return GetParameters()
        End Get
    End Property
End Class

Public Class Parameter
    Inherits BatchConfigObject

    Public ReadOnly Property ID As Integer
        Get
            Return CInt(Data("ID"))
        End Get
    End Property

    ''' <summary>The enumeration of the values, 0 for a numeric parameter.</summary>
    Public ReadOnly Property EnumNo As Integer
        Get
            Return If(Data.IsNull("ENUM_NO"), 0, CInt(Data("ENUM_NO")))
        End Get
    End Property

    Public ReadOnly Property MinValue As Double
        Get
            Return CDbl(Data("MIN_VALUE"))
        End Get
    End Property

    Public ReadOnly Property MaxValue As Double
        Get
            Return CDbl(Data("MAX_VALUE"))
        End Get
    End Property

    Public ReadOnly Property UnitOfMeasurement As String
        Get
            Return Text("BC_ENG_UNIT_TEXT")
        End Get
    End Property

    Public ReadOnly Property Type As EnumParameterType
        Get
            Return If(Text("TYPE") = "", EnumParameterType.NONE, CType(CInt(Data("TYPE")), EnumParameterType))
        End Get
    End Property

    Public ReadOnly Property VisuType As EnumParameterVisuType
        Get
            Return If(Text("VISU_TYPE") = "", EnumParameterVisuType.NONE, CType(CInt(Data("VISU_TYPE")), EnumParameterVisuType))
        End Get
    End Property
End Class

Public Class [Property]
    Inherits BatchConfigObject

    Public ReadOnly Property UnitOfMeasurement As String
        Get
            Return Text("BC_ENG_UNIT_TEXT")
        End Get
    End Property

    Public ReadOnly Property ID As Integer
        Get
            Return CInt(Data("ID"))
        End Get
    End Property
End Class

''' <summary>A unit of a PLC; Parent is its class, whose Parent is the area.</summary>
Public Class Unit
    Inherits BatchConfigObject

    Public Shadows ReadOnly Property Parent As [Class]
        Get
            Dim cls = Read(Of [Class])(BatchConfig, Nothing, "BC_CLASSES", "NO = " & CInt(Data("BC_CLASS_NO")))(0)
            Dim area = Read(Of BatchArea)(BatchConfig, Nothing, "BC_AREAS", "NO = " & CInt(cls.Data("BC_AREA_NO")))(0)
            Return Read(Of [Class])(BatchConfig, area, "BC_CLASSES", "NO = " & cls.No)(0)
        End Get
    End Property

    Public ReadOnly Property Comment As String
        Get
            Return Text("COMMENT")
        End Get
    End Property

    Public ReadOnly Property Symbol As String
        Get
            Return Text("CODE")
        End Get
    End Property

    ''' <summary>The modules of a type assigned to the unit (BC_UNIT_CM).</summary>
    Private Function Modules(Of T As {ControlModules.DatabaseControlModuleBase, New})(ByVal table As String) As List(Of T)
        Dim result As New List(Of T)
        For Each link In BatchConfig.Rows("BC_UNIT_CM", String.Format("UNIT_PLC_NO = {0} AND UNIT_NO = {1} AND MOD_TYPE = '{2}'", Data("BC_PLC_NO"), No, table.Substring(3)), "MOD_PLC_NO, MOD_NO")
            result.AddRange(Read(Of T)(BatchConfig, Nothing, table, String.Format("BC_PLC_NO = {0} AND NO = {1}", link("MOD_PLC_NO"), link("MOD_NO"))))
        Next
        Return result
    End Function
    Public Function GetAnalogInputs() As List(Of ControlModules.AIn)
        Return Modules(Of ControlModules.AIn)("BC_AIN")
    End Function
    Public Function GetCounters() As List(Of ControlModules.Counter)
        Return Modules(Of ControlModules.Counter)("BC_COUNTER")
    End Function
    Public Function GetFrequencyConverters() As List(Of ControlModules.FC)
        Return Modules(Of ControlModules.FC)("BC_FC")
    End Function

    Public Shared Function GetUnit(ByVal bc As BatchConfig, ByVal unitNo As Integer, ByVal plcNo As Integer) As Unit
        Return Read(Of Unit)(bc, Nothing, "BC_UNITS", String.Format("NO = {0} AND BC_PLC_NO = {1}", unitNo, plcNo)).Single
    End Function

    Public ReadOnly Property Plc As PLC
        Get
            Return Read(Of PLC)(BatchConfig, Nothing, "BC_PLC", "NO = " & CInt(Data("BC_PLC_NO"))).Single
        End Get
    End Property
End Class

''' <summary>An enumeration of parameter values (BC_ENUMERATIONS).</summary>
Public Class Enumeration
    Inherits BatchConfigObject

    Public Function GetEnumerationValues() As List(Of EnumerationValue)
        Return New BatchConfigReader(BatchConfig).GetEnumerationValues(No)
    End Function
End Class

''' <summary>One value of an enumeration (BC_ENUMS), with its texts.</summary>
Public Class EnumerationValue
    Inherits BatchConfigObject

    Public ReadOnly Property Value As Integer
        Get
            Return CInt(Data("VALUE"))
        End Get
    End Property
End Class
End Namespace
