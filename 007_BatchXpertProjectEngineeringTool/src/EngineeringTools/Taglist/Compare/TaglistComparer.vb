' Compares a tag-list file against the configuration database, one control-module type at a time,
' and collects the differences per module. ExecuteTask reads the chosen modules from the file,
' loads the database, and then calls CompareTaglist for each module's table, filtered to PlcNo.
' Before comparing, TransformTaglistToDbList renames the tag-list columns to the database column
' names and normalises some values. Rows are matched by NO. A database row with no tag-list row, a
' tag-list row with no database row, and a matched pair with differing columns each give one
' TaglistDiffEntry.
Imports BatchXpert_Project_Engineering_Tool.EngineeringTools.Taglist.ModuleType
Imports BatchXpert_Project_Engineering_Tool.EngineeringTools.Taglist.ModuleType.Select
Imports BatchXpert_Project_Engineering_Tool.EngineeringTools.Taglist.ModuleType.Update
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.DataBase.SchemaManager

Namespace EngineeringTools.Taglist.Compare
Public Class TaglistComparer
    Inherits EngineeringToolTaskBase

    Public Property PlcNo As Integer
    ''' <summary>
    ''' Filled by ExecuteTask with one entry per module. Add raises on a module already present, so
    ''' a second run on the same instance needs a cleared dictionary.
    ''' </summary>
    Public Property DiffList As New Dictionary(Of EnumControlModules, IEnumerable(Of TaglistDiffEntry))
    Public Property TaglistFileName As String
    Public Property ModulesToCompare As New List(Of EnumControlModules)

    Private ReadOnly Property Settings As BasicSettings = ApplicationSettings.Instance.BasicSettings

    Public Function TransformTaglistToDbList(Taglist As DataTable) As DataTable
        Dim DbList = New DataTable
        ' Merging into an empty table copies the schema and rows, so the renames below leave the
        ' caller's table untouched.
        DbList.Merge(Taglist, False, MissingSchemaAction.AddWithKey)

        ' Both spellings end up as STATION_ADRESS.
        If DbList.Columns.Contains("Station Adress") Then
            DbList.Columns("Station Adress").ColumnName = "STATION_ADRESS"
        End If
        If DbList.Columns.Contains("Station Address") Then
            DbList.Columns("Station Address").ColumnName = "STATION_ADRESS"
        End If

        If DbList.Columns.Contains("Station") Then
            DbList.Columns("Station").ColumnName = "STATION_NAME"
        End If

        If DbList.Columns.Contains("IO") Then
            DbList.Columns("IO").ColumnName = "IO_ADRESS"
        End If

        If DbList.Columns.Contains("No") Then
            DbList.Columns("No").ColumnName = "NO"
        End If

        If DbList.Columns.Contains("FB1") Then
            DbList.Columns("FB1").ColumnName = "FBA1_IO_ADRESS"
        End If

        If DbList.Columns.Contains("FB2") Then
            DbList.Columns("FB2").ColumnName = "FBA2_IO_ADRESS"
        End If

        If DbList.Columns.Contains("Switch") Then
            DbList.Columns("Switch").ColumnName = "MAINT_SW"
        End If

        If DbList.Columns.Contains("Runtime") Then
            DbList.Columns("Runtime").ColumnName = "MAINT_RUNTIME"
        End If

        If DbList.Columns.Contains("Comment") Then
            DbList.Columns("Comment").ColumnName = "COMMENT"
        End If

        If DbList.Columns.Contains("EngUnit") Then
            DbList.Columns("EngUnit").ColumnName = "BC_ENG_UNIT_TEXT"
        End If

        ' The tag-list names the IO type, the database holds its number.
        If DbList.Columns.Contains("IO Type") Then
            DbList.Columns("IO Type").ColumnName = "IO_TYPE"
            For Each dr As DataRow In DbList.Rows
                ' Turns an enum member name into its integer value. Empty cells are left as they
                ' are, and Enum.Parse raises on a name the enum does not contain.
                If Convert.ToString(dr("IO_TYPE")) <> "" Then dr("IO_TYPE") = CInt([Enum].Parse(GetType(EnumControlModuleIOType), CStr(dr("IO_TYPE"))))
            Next
        End If

        ' Upper-casing every column lets any tag-list column whose name matches a database column
        ' case-insensitively take part in the comparison, and the checks below rely on upper-case
        ' names.
        For Each col As DataColumn In DbList.Columns
            col.ColumnName = col.ColumnName.ToUpper
        Next

        If DbList.Columns.Contains("MAINT_SW") Then
            For Each dr As DataRow In DbList.Rows
                ' An empty maintenance switch becomes 0 and an empty runtime becomes 0.0, so blank
                ' cells compare as zero against the database.
                If dr.Item("MAINT_SW") Is Nothing OrElse TypeOf dr.Item("MAINT_SW") Is DBNull OrElse dr.Item("MAINT_SW") = "" Then
                    dr.Item("MAINT_SW") = 0
                End If
            Next
        End If

        If DbList.Columns.Contains("MAINT_RUNTIME") Then
            For Each dr As DataRow In DbList.Rows
                If dr.Item("MAINT_RUNTIME") Is Nothing OrElse TypeOf dr.Item("MAINT_RUNTIME") Is DBNull OrElse dr.Item("MAINT_RUNTIME") = "" Then
                    dr.Item("MAINT_RUNTIME") = 0R
                End If
            Next
        End If

        Return DbList
    End Function

    Public Function CompareTaglist(TagList As DataTable, DbList As DataTable, PlcNo As Integer) As IEnumerable(Of TaglistDiffEntry)
        ' CopyToDataTable raises on an empty array. When the PLC has no rows, an empty clone with
        ' the same schema is used instead, so every tag-list row is reported as missing from the
        ' database.
        Dim PlcRows As DataRow() = DbList.Select($"BC_PLC_NO={PlcNo}")
        If PlcRows.Length = 0 Then
            Return CompareTaglist(TagList, DbList.Clone)
        End If
        Return CompareTaglist(TagList, PlcRows.CopyToDataTable)
    End Function

    Public Function CompareTaglist(TagList As DataTable, DbList As DataTable) As IEnumerable(Of TaglistDiffEntry)
        Dim TransformedTagList = TransformTaglistToDbList(TagList)

        Dim Result As New List(Of TaglistDiffEntry)

        Dim ColumnsToCompare As New List(Of DataColumn)

        ' Only columns present in both tables are compared. The key NO, the PLC number and the two
        ' *_VAL columns are left out.
        For Each col As DataColumn In DbList.Columns
            If col.ColumnName <> "MAINT_SW_VAL" AndAlso col.ColumnName <> "MAINT_RUNTIME_VAL" AndAlso
                col.ColumnName <> "BC_PLC_NO" AndAlso col.ColumnName <> "NO" AndAlso TransformedTagList.Columns.Contains(col.ColumnName) Then
                ColumnsToCompare.Add(col)
            End If
        Next

        Dim DiffEntry As TaglistDiffEntry = Nothing

        For Each DbRow As DataRow In DbList.Rows

            DiffEntry = Nothing

            ' NO is matched as text, with single quotes doubled for the filter expression, so
            ' "A'1" becomes NO='A''1'. Only the first match is used.
            Dim TaglistRows As DataRow() = TransformedTagList.Select($"NO='{Convert.ToString(DbRow.Item("NO")).Replace("'", "''")}'")

            ' The database row has no counterpart in the tag list, so the entry holds only
            ' DataBaseRow.
            If TaglistRows.Length = 0 Then
                Result.Add(New TaglistDiffEntry With {
                           .TaglistRow = Nothing,
                           .DataBaseRow = DbRow
                           })

                Continue For
            End If

            Dim TagListRow As DataRow = TaglistRows(0)

            For Each Col As DataColumn In ColumnsToCompare
                If Not CompareDataRowValue(DbRow.Item(Col.ColumnName), TagListRow.Item(Col.ColumnName)) Then
                    If DiffEntry Is Nothing Then
                        ' The entry is created on the first differing column, so each row pair
                        ' yields at most one entry listing all of its differing columns.
                        DiffEntry = New TaglistDiffEntry With {
                        .TaglistRow = TagListRow,
                        .DataBaseRow = DbRow
                        }
                    End If
                    DiffEntry.DiffColumns.Add(Col.ColumnName)
                End If
            Next

            If DiffEntry IsNot Nothing Then
                Result.Add(DiffEntry)
            End If
        Next

        ' A second pass finds tag-list rows whose NO is absent from the database and records them
        ' with DataBaseRow set to Nothing.
        For Each DataRow As DataRow In TransformedTagList.Rows
            Dim Rows = DbList.Select($"NO='{Convert.ToString(DataRow.Item("NO")).Replace("'", "''")}'")
            If Rows.Length = 0 Then
                Result.Add(New TaglistDiffEntry With {
                           .TaglistRow = DataRow,
                           .DataBaseRow = Nothing
                           })
            End If
        Next
        Return Result
    End Function


    ''' <summary>
    ''' DBNull on either side counts as equal, so a blank cell never reports a difference. Otherwise
    ''' the values are compared with late-bound =, so values of different types can match after
    ''' conversion, for example "5" and 5.
    ''' </summary>
    Private Function CompareDataRowValue(dr1 As Object, dr2 As Object) As Boolean
        If TypeOf dr1 Is DBNull AndAlso TypeOf dr2 Is DBNull Then
            Return True
        ElseIf TypeOf dr1 Is DBNull AndAlso Not TypeOf dr2 Is DBNull Then
            Return True
        ElseIf Not TypeOf dr1 Is DBNull AndAlso TypeOf dr2 Is DBNull Then
            Return True
        Else
            Return dr1 = dr2
        End If
    End Function

    Public Overrides Sub ExecuteTask()
        ' One step is for reading the tag list, one for loading the database and one for each
        ' compared module.
        MyBase.ProgressTotal = 3 + Me.ModulesToCompare.Count

        LogInfo("Reading Taglist")

        Dim Taglist1 As New Taglist(TaglistFileName)
        Dim TaglistData = Taglist1.ReadModules(ModulesToCompare)

        Progress += 1

        LogInfo("Reading Database")

        Dim bc As New BatchConfig(Settings.BatchConfigConnection)
        bc.Load()

        Progress += 1

        ' The loop runs over the modules that ReadModules returned, not over ModulesToCompare
        ' itself.
        For Each ModuleType In TaglistData.Keys
            LogInfo("Compare module: " & ModuleType.ToString())

            Dim TaglistTable As DataTable = TaglistData(ModuleType)
            Dim DbListTable As DataTable = bc.DataSet.Tables(GetDataBaseTableName(ModuleType))

            DiffList.Add(ModuleType, CompareTaglist(TaglistTable, DbListTable, PlcNo))

            Progress += 1
        Next
    End Sub

    Private Function GetDataBaseTableName(moduleType As EnumControlModules) As String
        ' Two module types have irregular table names. All others map to "BC_" plus their
        ' upper-cased short name.
        If moduleType = EnumControlModules.ContentMeasure Then
            Return "BC_VALUES"
        ElseIf moduleType = EnumControlModules.EventCounter Then
            Return "BC_COUNTER"
        Else
            Return "BC_" & ControlModuleNameConverter.GetShortModuleNameOf(moduleType).ToUpper
        End If

    End Function

    ''' <summary>
    ''' In each entry at most one of the two rows is Nothing. DiffColumns is filled only when both
    ''' rows are present.
    ''' </summary>
    Public Class TaglistDiffEntry
        Public Property DataBaseRow As DataRow
        Public Property TaglistRow As DataRow
        Public Property DiffColumns As New List(Of String)

    End Class

End Class
End Namespace
