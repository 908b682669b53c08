Imports SeldaRio.Forms

Namespace Library
    Public Class DialogTests
        Inherits ExampleWindow

        <Fact>
        Public Sub ExceptionDialogShowsTheError()
            Dim shown As String = Nothing
            Programs.CloseWhenShown(Of ExceptionDialog)(Sub(d) shown = d.labelMessage.Text)
            Window.MenuException.PerformClick()
            Assert.Equal("The made-up valve V-12 did not open.", shown)

            ' The unhandled-error handlers pass the exception alone: the dialog keeps its own sentence.
            Programs.CloseWhenShown(Of UnhandledExceptionDialog)(Sub(d) shown = d.labelMessage.Text)
            Call New UnhandledExceptionDialog().ShowDialog(New InvalidOperationException("The made-up agitator M-3 stopped."))
            Assert.Equal("An unexpected error occurred and the program will close.", shown)
        End Sub

        <Fact>
        Public Sub AboutAndPropertyGridsShowTheirData()
            Dim product As String = Nothing
            Programs.CloseWhenShown(Of AboutDialog)(Sub(d) product = d.LabelProductName.Text)
            Window.MenuAbout.PerformClick()
            Assert.Equal(GetType(AboutDialog).Assembly.GetCustomAttributes(GetType(Reflection.AssemblyProductAttribute), False).Cast(Of Reflection.AssemblyProductAttribute).Single.Product, product)

            Dim selected As Object = Nothing
            Programs.CloseWhenShown(Of PropertyGridDialog)(Sub(d) selected = d.PropertyGrid.SelectedObject)
            Window.MenuPropertyGrid.PerformClick()
            Assert.Equal("Dosing pump P-101", CType(selected, Example.MainWindow.PumpSettings).Name)

            Window.MenuReadOnlyGrid.PerformClick()
            Dim grid = Application.OpenForms.Cast(Of Form)().Last().Controls.OfType(Of ReadOnlyPropertyGrid)().Single()
            Dim flow As GridItem = grid.SelectedGridItem.Parent.GridItems.Cast(Of GridItem)().Single(Function(item) item.Label = "Flow")
            ' The grid's own way in for a value typed into a row.
            flow.GetType().GetMethod("SetValue", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).Invoke(flow, {"99", Nothing})
            Assert.Equal(12.5, CType(grid.SelectedObject, Example.MainWindow.PumpSettings).Flow)
        End Sub

        <Fact>
        Public Sub PasswordAndStringDialogsAnswerOKAndCancel()
            Programs.CloseWhenShown(Of PasswordDialog)(Sub(d)
                                                           d.PasswordTextBox.Text = "secret"
                                                           d.OKButton.PerformClick()
                                                       End Sub)
            Window.MenuPassword.PerformClick()
            Assert.Equal("A password of 6 characters was entered.", LogEntries().Last().Message)

            Programs.CloseWhenShown(Of SingleStringSelectDialog)(Sub(d)
                                                                     d.UserInputText = "Yoghurt"
                                                                     d.ButtonOK.PerformClick()
                                                                 End Sub)
            Window.MenuStringSelect.PerformClick()
            Assert.Equal("Recipe name: Yoghurt", LogEntries().Last().Message)

            Programs.CloseWhenShown(Of SingleStringSelectDialog)(Sub(d) d.ButtonCancel.PerformClick())
            Window.MenuStringSelect.PerformClick()
            Assert.Equal("No recipe name given.", LogEntries().Last().Message)
        End Sub

        <Fact>
        Public Sub FileNameBoxesColourValidAndInvalidNamesPerSelectionType()
            Window.MenuFileNames.PerformClick()
            Dim boxes = Application.OpenForms.Cast(Of Form)().Last().Controls(0).Controls.OfType(Of FileNameSelectionTextBox)().ToList()
            Dim missingFolder As String = Path.Combine(Programs.NewTempFolder(), "missing")
            For Each box In boxes
                Assert.Equal(box.ValidFileNameColor, box.TextBoxFileName.BackColor)
            Next
            ' A file that does not exist yet is valid to save to when its folder exists.
            boxes(1).FileNameString = Path.Combine(Path.GetTempPath(), "new-file.txt")
            Assert.Equal(boxes(1).ValidFileNameColor, boxes(1).TextBoxFileName.BackColor)
            For Each box In boxes
                box.FileNameString = Path.Combine(missingFolder, "x")
                Assert.Equal(box.InvalidFileNameColor, box.TextBoxFileName.BackColor)
            Next
            ' A folder whose parent exists is still invalid when it does not exist itself.
            boxes(2).FileNameString = missingFolder
            Assert.Equal(boxes(2).InvalidFileNameColor, boxes(2).TextBoxFileName.BackColor)
        End Sub

    End Class
End Namespace
