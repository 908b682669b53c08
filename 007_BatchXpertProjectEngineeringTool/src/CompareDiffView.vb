' Shows the result of a taglist-to-database comparison as a grouped ListView, with one group per
' control module. Passing a diff dictionary to the constructor or assigning Difflist stores it and
' rebuilds the view through RefreshView. Each row has a status or column name, then the taglist
' value and the database value, then the NO, CODE and TEXT_0 to TEXT_2 fields.
Imports SeldaRio.BatchXpert.DataBase
Imports BatchXpert_Project_Engineering_Tool.EngineeringTools.Taglist.Compare

Public Class CompareDiffView

    ''' <summary>
    ''' Starts empty, so a view made with the parameterless constructor shows nothing until Difflist
    ''' is assigned.
    ''' </summary>
    Private _DiffList As New Dictionary(Of EnumControlModules, IEnumerable(Of TaglistComparer.TaglistDiffEntry))
    Public Property Difflist() As Dictionary(Of EnumControlModules, IEnumerable(Of TaglistComparer.TaglistDiffEntry))
        Get
            Return _DiffList
        End Get
        Set(ByVal value As Dictionary(Of EnumControlModules, IEnumerable(Of TaglistComparer.TaglistDiffEntry)))
            _DiffList = value
            ' Assigning the property redraws the view at once, so callers need no separate refresh
            ' call.
            RefreshView()
        End Set
    End Property

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub New(ByVal Difflist As Dictionary(Of EnumControlModules, IEnumerable(Of TaglistComparer.TaglistDiffEntry)))

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _DiffList = Difflist
        RefreshView()

    End Sub

    Private Sub RefreshView()

        ' Clearing items and groups together stops the rows of the previous diff from piling up
        ' across refreshes.
        ListView.Items.Clear()
        ListView.Groups.Clear()

        ' A Nothing dictionary leaves the view empty instead of throwing.
        If _DiffList Is Nothing Then Exit Sub

        For Each Module_ In _DiffList.Keys
            Dim Group As New ListViewGroup(Module_.ToString)
            ' The group is added even for a module with no entries, so such a module shows as an
            ' empty group.
            ListView.Groups.Add(Group)
            For Each TableDiff In Difflist(Module_)
                ' A missing database row means the entry exists only in the taglist, so its
                ' identifying fields come from the taglist row and both value columns are left
                ' blank.
                If TableDiff.DataBaseRow Is Nothing Then
                    Dim Item As ListViewItem = ListView.Items.Add("Does not exist in database")
                    Item.SubItems.Add("")
                    Item.SubItems.Add("")
                    With TableDiff.TaglistRow
                        Item.SubItems.Add(Convert.ToString(!NO))
                        Item.SubItems.Add(Convert.ToString(!CODE))
                        Item.SubItems.Add(Convert.ToString(!TEXT_0))
                        Item.SubItems.Add(Convert.ToString(!TEXT_1))
                        Item.SubItems.Add(Convert.ToString(!TEXT_2))
                    End With
                    Item.Group = Group
                    Item.ImageKey = "InDbMissing"
                ElseIf TableDiff.TaglistRow Is Nothing Then
                    Dim Item As ListViewItem = ListView.Items.Add("Does not exist in taglist")
                    Item.SubItems.Add("")
                    Item.SubItems.Add("")
                    With TableDiff.DataBaseRow
                        Item.SubItems.Add(Convert.ToString(!NO))
                        Item.SubItems.Add(Convert.ToString(!CODE))
                        Item.SubItems.Add(Convert.ToString(!TEXT_0))
                        Item.SubItems.Add(Convert.ToString(!TEXT_1))
                        Item.SubItems.Add(Convert.ToString(!TEXT_2))
                    End With
                    Item.Group = Group
                    Item.ImageKey = "InListMissing"
                Else
                    ' Both rows exist here, so each differing column gets its own row. For
                    ' example, two differing columns give two rows, and an entry with no
                    ' DiffColumns adds no row.
                    For Each Diffname In TableDiff.DiffColumns
                        Dim Item As ListViewItem = ListView.Items.Add(Diffname)
                        With TableDiff.TaglistRow
                            Item.SubItems.Add(Convert.ToString(.Item(Diffname)))
                        End With
                        ' The identifying fields for changed rows are read from the database row,
                        ' not from the taglist row.
                        With TableDiff.DataBaseRow
                            Item.SubItems.Add(Convert.ToString(.Item(Diffname)))
                            Item.SubItems.Add(Convert.ToString(!NO))
                            Item.SubItems.Add(Convert.ToString(!CODE))
                            Item.SubItems.Add(Convert.ToString(!TEXT_0))
                            Item.SubItems.Add(Convert.ToString(!TEXT_1))
                            Item.SubItems.Add(Convert.ToString(!TEXT_2))
                        End With
                        Item.Group = Group
                        Item.ImageKey = "Edit"
                    Next
                End If
            Next
        Next

    End Sub

End Class
