' Supplies the module tables for a TaglistImporter by reading them from a taglist file. The module
' types to read are either every EnumControlModules value or a subset given to the constructor.
' GetModulesToImport reads the file named at call time, logs the step, and logs and rethrows any
' error.
Imports SeldaRio.BatchXpert.DataBase

Namespace EngineeringTools.Taglist.Import
''' <remarks>
''' This Class is intended to import Tagslits from a file.
'''</remarks>
Friend Class TaglistFileImporter
    Inherits TaglistImporter
    Private _TaglistFileName As String
    ''' <summary>
    ''' Exposed as a read-only property, but the list itself can still be changed by callers before
    ''' the modules are read.
    ''' </summary>
    Private _ModulesToImport As New List(Of EnumControlModules)
    Public Property TaglistFileName() As String
        Get
            Return _TaglistFileName
        End Get
        Set(ByVal value As String)
            _TaglistFileName = value
        End Set
    End Property
    Public ReadOnly Property ModulesToImport As List(Of EnumControlModules)
        Get
            Return _ModulesToImport
        End Get
    End Property

    Public Sub New(ByVal taglistFilename As String)
        ' Without a subset, every defined module type is read.
        For Each Type As Object In [Enum].GetValues(GetType(EnumControlModules))
            _ModulesToImport.Add(Type)
        Next

        _TaglistFileName = taglistFilename
    End Sub

    Public Sub New(ByVal taglistFilename As String, ByVal modulesToImport As IEnumerable(Of EnumControlModules))
        ' The caller's sequence is copied, so later changes to it have no effect; duplicates are
        ' kept as given.
        For Each Type As EnumControlModules In modulesToImport
            _ModulesToImport.Add(Type)
        Next
        _TaglistFileName = taglistFilename
    End Sub

    Protected Overrides Function GetModulesToImport() As Dictionary(Of EnumControlModules, DataTable)
        Try
            ' A new Taglist is built from the current TaglistFileName on each call, so changing
            ' the property after construction changes the file that is read.
            Dim t As New Taglist(TaglistFileName)
            LogInfo("Reading tag-list")
            Return t.ReadModules(ModulesToImport)
        Catch ex As Exception
            LogError(ex, "Reading tag-list")
            ' Throw with no argument keeps the original stack trace after the error is logged.
            Throw
        End Try


    End Function

End Class
End Namespace
