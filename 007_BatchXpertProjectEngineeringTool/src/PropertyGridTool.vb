''' <summary>
''' Displays any object in PropertyGridSettings; setting SelectedSettings stores it and refreshes
''' the grid at once, so the grid shows the last assigned object.
''' </summary>
Public Class PropertyGridTool
    Inherits EngineeringControlBase

    Private _Settings

    Public Property SelectedSettings As Object
        Get
            Return _Settings
        End Get
        Set(value As Object)
            _Settings = value 

            FillSettingsView()
        End Set
    End Property
    Private Sub FillSettingsView()
        PropertyGridSettings.SelectedObject = _Settings
    End Sub
End Class
