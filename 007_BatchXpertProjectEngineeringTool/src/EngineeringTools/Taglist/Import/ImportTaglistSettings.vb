' Holds the options for a taglist import as a designer component, and each setting carries a
' Description attribute for property views. By default, missing units of measurement are imported,
' the database is backed up first, and "%" is the fallback unit. Also by default, descriptions are
' cut at 40 characters, and symbols over 20 are left uncut. How these options are applied is
' decided by the code that reads them.
Imports System.ComponentModel
Imports SeldaRio.BatchXpert.DataBase

Namespace EngineeringTools.Taglist.Import
Public Class ImportTaglistSettings
    Inherits System.ComponentModel.Component
    ''' <summary>
    ''' specifies the action to be taken, if an Unit of Measurement adjusted in the Taglist is not yet existing in the database. Select Import if the UoM is to be automatically imported
    ''' </summary>
    Public Enum EnumUnitOfMeasurementBehaviour
        ''' <summary>
        ''' Exactly three outcomes for an unknown unit: stop, ask the user, or import it.
        ''' </summary>
        AbortOperation
        UserConfirmation
        [Import]
    End Enum

    Private _DefaultUnitOfMeasurement As String = "%"
    Private _UnitOfMeasurementBehaviour As EnumUnitOfMeasurementBehaviour = EnumUnitOfMeasurementBehaviour.Import
    Private _BackupDatabaseBeforeImport As Boolean = True

    <Description("specifies the action to be taken, if an Unit of Measurement adjusted in the Taglist is not yet existing in the database. Select Import if the UoM is to be automatically imported")>
    Public Property UnitOfMeasurementBehaviour As EnumUnitOfMeasurementBehaviour
        Get
            Return _UnitOfMeasurementBehaviour
        End Get
        Set(value As EnumUnitOfMeasurementBehaviour)
            _UnitOfMeasurementBehaviour = value
        End Set
    End Property

    <Description("Specifies if an Backup shall be taken before an import operation into the database. it is strongly advised to set this value to 'TRUE'")>
    Public Property BackupDatabaseBeforeImport As Boolean
        Get
            Return _BackupDatabaseBeforeImport
        End Get
        Set(value As Boolean)
            _BackupDatabaseBeforeImport = value
        End Set
    End Property

    <Description("if no Unit of Measurement is specified for an control module in the taglist, it will use this default")>
    Public Property DefaultUnitOfMeasurement As String
        Get
            Return _DefaultUnitOfMeasurement
        End Get
        Set(value As String)
            _DefaultUnitOfMeasurement = value
        End Set
    End Property
    <Description("Automatically Truncates description that are longer than the maximum length")>
    Public Property AutomaticTruncateLongDescriptions As Boolean = True

    ''' <summary>
    ''' The setter accepts any integer, including zero or negative values.
    ''' </summary>
    <Description("A The maximum length of descriptions for any control module that is allowed for upload")>
    Public Property MaximumDescriptionLength As Integer = 40


    <Description("Automatically Truncates description that are longer than the maximum length")>
    Public Property AutomaticTruncateLongSymbols As Boolean = False

    ''' <summary>
    ''' The symbol limit is half the description limit by default, and its truncation is off unless
    ''' AutomaticTruncateLongSymbols is set.
    ''' </summary>
    <Description("A The maximum length of descriptions for any control module that is allowed for upload")>
    Public Property MaximumSymbolLength As Integer = 20

End Class
End Namespace
