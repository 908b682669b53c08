' Moves localization text between the database and an Excel workbook. On load it points the file
' picker at Localization.xlsx in the working directory, creating that folder if needed, and lists
' the localization categories. Each button copies the checked categories and the chosen file into
' an importer or exporter and passes it to BeginWork.
Imports SeldaRio.BatchXpert.Backup

Namespace EngineeringTools.Database
Public Class DatabaseLocalization

    ''' <summary>
    ''' Imports the taglist into the database.
    ''' </summary>
    Private Sub DoTaglistImport()
        Dim Importer As New LocalizationListImporter
        Importer.Text0 = CheckBoxText0.Checked
        Importer.Text1 = CheckBoxText1.Checked
        Importer.Text2 = CheckBoxText2.Checked
        ' Cleared so the importer gets only the categories checked at click time.
        Importer.CategoriesToImport.Clear()
        For Each Item As ListViewItem In ListViewCategories.Items
            ' Tag holds the enum value set on load, so the category itself is passed, not its
            ' display text.
            If Item.Checked Then Importer.CategoriesToImport.Add(Item.Tag)
        Next
        Importer.TaglistFileName = FileNameSelection.FileName.FullName
        BeginWork(Importer)
    End Sub

    ''' <summary>
    ''' Exports the localization list
    ''' </summary>
    Private Sub DoLocalizationListExport()
        Dim Exporter As New LocationListExporter
        Exporter.CategoriesToExport.Clear()
        For Each Item As ListViewItem In ListViewCategories.Items
            If Item.Checked Then Exporter.CategoriesToExport.Add(Item.Tag)
        Next
        Exporter.TaglistFileName = FileNameSelection.FileName.FullName
        BeginWork(Exporter)
    End Sub

    Private Sub ButtonExportSelected_Click(sender As Object, e As EventArgs) Handles ButtonExportSelected.Click
        DoLocalizationListExport()
    End Sub

    Private Sub ButtonImportSelected_Click(sender As Object, e As EventArgs) Handles ButtonImportSelected.Click
        DoTaglistImport()
    End Sub

    Private Sub ImportTaglist_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The file name is appended directly, so WorkingDirectory must already end with a path
        ' separator.
        Dim Fi As New IO.FileInfo(Me.WorkingDirectory & "Localization.xlsx")
        If Fi.Directory.Exists = False Then Fi.Directory.Create()
        FileNameSelection.FileName = Fi
        'Categories
        For Each Item As LocalizationList.LocalizationCategories In [Enum].GetValues(GetType(LocalizationList.LocalizationCategories))
            Dim LvItem As ListViewItem = ListViewCategories.Items.Add(Item.ToString)
            LvItem.Tag = Item
            ' Every category starts checked except Enumerations.
            LvItem.Checked = Not Item = LocalizationList.LocalizationCategories.Enumerations

        Next

    End Sub
End Class
End Namespace
