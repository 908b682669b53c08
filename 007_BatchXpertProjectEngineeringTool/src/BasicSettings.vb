' Holds the language and database settings for the engineering tool as a designer component,
' taking every starting value from the shared GeneralBatchXpertSettings instance when the object
' is created. Each of the three cultures can be reached in two ways: as a CultureInfo shown in the
' property grid, or by its name through a hidden string property that reads and writes the same
' field. The connection strings are read from the shared settings on every access. The two
' SqlConnection objects, by contrast, are built once from the strings current at construction, so
' later changes to the settings do not reach them.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports SeldaRio.Design
Imports SeldaRio.BatchXpert.Configuration
Public Class BasicSettings
    Inherits Component

    ''' <summary>
    ''' If SystemLanguage0 is not a known culture name, the CultureInfo constructor throws, and
    ''' creating a BasicSettings fails with it; the same holds for the next two fields.
    ''' </summary>
    Private _BX_Text_0 As Globalization.CultureInfo = New Globalization.CultureInfo(GeneralBatchXpertSettings.Instance.SystemLanguage0)
    Private _BX_Text_1 As Globalization.CultureInfo = New Globalization.CultureInfo(GeneralBatchXpertSettings.Instance.SystemLanguage1)
    Private _BX_Text_2 As Globalization.CultureInfo = New Globalization.CultureInfo(GeneralBatchXpertSettings.Instance.SystemLanguage2)
    ''' <summary>
    ''' The connection objects are only created here and are not opened; each keeps the connection
    ''' string it was given at construction.
    ''' </summary>
    Private _BatchConfigConnection As New SqlConnection(GeneralBatchXpertSettings.Instance.BatchConfigConnection)
    Private _BDEConnection As New SqlConnection(GeneralBatchXpertSettings.Instance.BdeConnection)
    Public Property BX_Text_0 As Globalization.CultureInfo
        Get
            Return _BX_Text_0
        End Get
        Set(value As Globalization.CultureInfo)
            _BX_Text_0 = value
        End Set
    End Property
    Public Property BX_Text_1 As Globalization.CultureInfo
        Get
            Return _BX_Text_1
        End Get
        Set(value As Globalization.CultureInfo)
            _BX_Text_1 = value
        End Set
    End Property
    Public Property BX_Text_2 As Globalization.CultureInfo
        Get
            Return _BX_Text_2
        End Get
        Set(value As Globalization.CultureInfo)
            _BX_Text_2 = value
        End Set
    End Property

    <Browsable(False)>
    Public Property BX_Text_0_CultureName As String
        Get
            Return BX_Text_0.Name
        End Get
        Set(value As String)
            ' The setter replaces the shared field, so BX_Text_0 changes as well; setting "de-DE"
            ' makes the getter return "de-DE". An unknown name throws before the assignment,
            ' leaving the old culture in place.
            BX_Text_0 = New Globalization.CultureInfo(value)
        End Set
    End Property
    <Browsable(False)>
    Public Property BX_Text_1_CultureName As String
        Get
            Return BX_Text_1.Name
        End Get
        Set(value As String)
            BX_Text_1 = New Globalization.CultureInfo(value)
        End Set
    End Property
    <Browsable(False)>
    Public Property BX_Text_2_CultureName As String
        Get
            Return BX_Text_2.Name
        End Get
        Set(value As String)
            BX_Text_2 = New Globalization.CultureInfo(value)
        End Set
    End Property
    <Browsable(False)>
    Public ReadOnly Property BatchConfigConnection As SqlConnection
        Get
            Return _BatchConfigConnection
        End Get
    End Property

    <Browsable(False)>
    Public ReadOnly Property BDEConnection As SqlConnection
        Get
            Return _BDEConnection
        End Get
    End Property

    <Editor(GetType(SQLConnectionUIEditor), GetType(Drawing.Design.UITypeEditor))>
    Public ReadOnly Property BatchConfigConnectionString As String
        Get
            ' This is read live from the shared settings, so it can differ from the string that
            ' _BatchConfigConnection was built with.
            Return GeneralBatchXpertSettings.Instance.BatchConfigConnection
        End Get
    End Property
    <Editor(GetType(SQLConnectionUIEditor), GetType(Drawing.Design.UITypeEditor))>
    Public ReadOnly Property BDEConnectionString As String
        Get
            Return GeneralBatchXpertSettings.Instance.BdeConnection
        End Get
    End Property
End Class
