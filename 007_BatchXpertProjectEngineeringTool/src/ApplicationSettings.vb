' Holds the application settings as one shared object on the XML settings base. It has a
' sub-settings object for basic, alarm message, HMI, PLC, and taglist import and export options.
' The constructor puts four BasicSettings members on the base ignore list. The lifecycle hooks add
' log entries around file creation, repair, load and save, and still call the base implementation.
Imports SeldaRio.Settings
Imports SeldaRio.Logging
Imports BatchXpert_Project_Engineering_Tool.EngineeringTools.HMI
Imports BatchXpert_Project_Engineering_Tool.EngineeringTools.PLC
Imports BatchXpert_Project_Engineering_Tool.EngineeringTools.Taglist.Import

Public Class ApplicationSettings
    Inherits ApplicationXMLSettingsBase

    ''' <summary>
    ''' Created once when the type is initialised; ReadOnly stops the reference being replaced,
    ''' though the settings it holds can still change.
    ''' </summary>
    Public Shared ReadOnly Instance As ApplicationSettings = New ApplicationSettings

    ''' <summary>
    ''' Hidden keeps the Windows Forms designer from writing this property into designer code, as on
    ''' every sub-settings property here; each starts as a new object, so none is Nothing after
    ''' construction.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property BasicSettings() As BasicSettings = New BasicSettings


    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property AlarmMessageSettings As AlarmMessageSettings = New AlarmMessageSettings

    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property GraphPic8Settings As GraphPic8.GraphPic8Settings = New GraphPic8.GraphPic8Settings

    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property WinCCFlexibleSettings As WinCCFlexible.WinCCFlexibleAlarmMessageSettings = New WinCCFlexible.WinCCFlexibleAlarmMessageSettings

    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property MoviconSettings As Movicon.MoviconSettings = New Movicon.MoviconSettings

    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property SimaticV5xSettings As SimaticV5.SimaticV5xSettings = New SimaticV5.SimaticV5xSettings

    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property SimaticTia1500Settings As SimaticTia1500.SimaticTIA1500Settings = New SimaticTia1500.SimaticTIA1500Settings

    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property SimaticTIA1200Settings As SimaticTIA1200.SimaticTIA1200Settings = New SimaticTIA1200.SimaticTIA1200Settings

    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property TagListImportSettings As ImportTaglistSettings = New ImportTaglistSettings

    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property TagListExportSettings As EngineeringTools.Taglist.Export.ExportTaglistSettings = New EngineeringTools.Taglist.Export.ExportTaglistSettings

    Private Log As Logger = New Logger("ApplicationSettings")

    Public Sub New()
        ' Registering in the constructor puts the exclusion in place before the instance is used;
        ' NameOf keeps these names in step if the members are renamed.
        Me.AddPropertyToIgnore(GetType(BasicSettings), NameOf(BasicSettings.BX_Text_0))
        Me.AddPropertyToIgnore(GetType(BasicSettings), NameOf(BasicSettings.BX_Text_1))
        Me.AddPropertyToIgnore(GetType(BasicSettings), NameOf(BasicSettings.BX_Text_2))
        Me.AddPropertyToIgnore(GetType(BasicSettings), NameOf(BasicSettings.BatchConfigConnection))
    End Sub

    Protected Overrides Function OnBeforeNewFileCreated() As Boolean
        ' Returns the base decision unchanged; checks to run before creating a new file would go
        ' here.
        Return MyBase.OnBeforeNewFileCreated()
    End Function

    Protected Overrides Sub OnAfterNewFileCreated()
        ' Logging before the base call means the entry is written even if the base hook throws.
        Log.Info("New Engineering Tools Settings Created")
        MyBase.OnAfterNewFileCreated()
    End Sub

    Protected Overrides Sub OnAfterNewFileCreationFailed(ex As Exception)
        Log.[Error]("Failed to create New Engineering Tools Settings Created. {0}", ex)
        MyBase.OnAfterNewFileCreationFailed(ex)
    End Sub

    Protected Overrides Function OnBeforeRepairFile() As Boolean
        Log.Warning("Engineering Tools Settings need to be repaired")
        ' Only adds a warning; whether repair goes ahead is still decided by the base result.
        Return MyBase.OnBeforeRepairFile()
    End Function

    Protected Overrides Sub OnAfterRepairFile()
        Log.Info("Engineering Tools Settings successfully repaired")
        MyBase.OnAfterRepairFile()
    End Sub

    Protected Overrides Sub OnAfterRepairFileFailed(ex As Exception)
        Log.Error("Failed to repair Engineering Tools Settings. {0}", ex)
        MyBase.OnAfterRepairFileFailed(ex)
    End Sub

    Protected Overrides Sub OnAfterSettingsLoaded()
        ' Filename shows which file the loaded values came from.
        Log.Debug("Engineering Tools Settings loaded from '{0}'", Me.Filename)
        MyBase.OnAfterSettingsLoaded()
    End Sub

    Protected Overrides Sub OnAfterSettingsSaved()
        ' Here the base runs first, so the saved entry is logged only if the base hook returns
        ' without throwing.
        MyBase.OnAfterSettingsSaved()
        Log.Info("Engineering Tools Settings saved to '{0}'", Me.Filename)
    End Sub
End Class
