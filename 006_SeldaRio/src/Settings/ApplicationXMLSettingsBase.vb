Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Xml

Namespace Settings
''' <summary>
''' Base of an application's settings object that keeps its public read/write properties in one
''' XML file. Load creates the file when it is missing and rewrites it from the current values
''' when it cannot be read; the hooks let the derived class log or veto each step.
''' </summary>
Public MustInherit Class ApplicationXMLSettingsBase

    Private ReadOnly _Ignored As New List(Of PropertyInfo)

    ''' <summary>
    ''' The settings file; by default "&lt;type name&gt;.xml" in the user's application data folder
    ''' of the program.
    ''' </summary>
    <Browsable(False)>
    Public Property Filename As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData),
                                                      If(Reflection.Assembly.GetEntryAssembly()?.GetName.Name, "SeldaRio"), Me.GetType.Name & ".xml")

    Protected Sub AddPropertyToIgnore(ByVal type As Type, ByVal propertyName As String)
        _Ignored.Add(type.GetProperty(propertyName))
    End Sub

    Public Sub Load()
        If Not File.Exists(Filename) Then
            If Not OnBeforeNewFileCreated() Then Return
            Try
                Save()
                OnAfterNewFileCreated()
            Catch ex As Exception
                OnAfterNewFileCreationFailed(ex)
            End Try
            Return
        End If
        Try
            Dim doc As New XmlDocument
            doc.Load(Filename)
            ReadObject(doc.DocumentElement, Me)
        Catch ex As Exception When Not TypeOf ex Is IOException AndAlso Not TypeOf ex Is UnauthorizedAccessException
            If Not OnBeforeRepairFile() Then Return
            Try
                Save()
                OnAfterRepairFile()
            Catch ex2 As Exception
                OnAfterRepairFileFailed(ex2)
            End Try
            Return
        End Try
        OnAfterSettingsLoaded()
    End Sub

    Public Sub Save()
        Dim doc As New XmlDocument
        doc.AppendChild(doc.CreateElement(Me.GetType.Name))
        WriteObject(doc.DocumentElement, Me)
        Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(Filename)))
        doc.Save(Filename)
        OnAfterSettingsSaved()
    End Sub

#Region "Hooks"
    Protected Overridable Function OnBeforeNewFileCreated() As Boolean
        Return True
    End Function
    Protected Overridable Sub OnAfterNewFileCreated()
    End Sub
    Protected Overridable Sub OnAfterNewFileCreationFailed(ex As Exception)
    End Sub
    Protected Overridable Function OnBeforeRepairFile() As Boolean
        Return True
    End Function
    Protected Overridable Sub OnAfterRepairFile()
    End Sub
    Protected Overridable Sub OnAfterRepairFileFailed(ex As Exception)
    End Sub
    Protected Overridable Sub OnAfterSettingsLoaded()
    End Sub
    Protected Overridable Sub OnAfterSettingsSaved()
    End Sub
#End Region

#Region "XML"
    ''' <summary>
    ''' A value is written as text when its type converts to and from a string by itself (numbers,
    ''' enums, colours, time spans...); other objects are written as their own properties.
    ''' </summary>
    Private Shared Function IsText(ByVal type As Type) As Boolean
        If type Is GetType(String) OrElse type.IsPrimitive OrElse type.IsEnum Then Return True
        Dim conv As TypeConverter = TypeDescriptor.GetConverter(type)
        Return conv.GetType IsNot GetType(TypeConverter) AndAlso Not TypeOf conv Is ExpandableObjectConverter AndAlso
            Not TypeOf conv Is ReferenceConverter AndAlso Not TypeOf conv Is CollectionConverter AndAlso
            conv.CanConvertFrom(GetType(String)) AndAlso conv.CanConvertTo(GetType(String))
    End Function

    Private Iterator Function SettingProperties(ByVal obj As Object) As IEnumerable(Of PropertyInfo)
        For Each p As PropertyInfo In obj.GetType.GetProperties(BindingFlags.Public Or BindingFlags.Instance)
            If p.GetIndexParameters.Length > 0 OrElse Not p.CanRead OrElse p.Name = NameOf(Filename) Then Continue For
            If _Ignored.Exists(Function(i) i IsNot Nothing AndAlso i.Name = p.Name AndAlso i.DeclaringType.IsAssignableFrom(p.DeclaringType)) Then Continue For
            If Not p.CanWrite OrElse p.PropertyType.IsInterface OrElse p.PropertyType.IsValueType AndAlso Not IsText(p.PropertyType) Then Continue For
            Yield p
        Next
    End Function

    Private Sub WriteValue(ByVal element As XmlElement, ByVal value As Object)
        If IsText(value.GetType) Then
            element.InnerText = TypeDescriptor.GetConverter(value.GetType).ConvertToInvariantString(value)
        ElseIf TypeOf value Is IList Then
            For Each item In DirectCast(value, IList)
                If item Is Nothing Then Continue For
                Dim child As XmlElement = element.OwnerDocument.CreateElement("Item")
                WriteValue(child, item)
                element.AppendChild(child)
            Next
        Else
            WriteObject(element, value)
        End If
    End Sub

    Private Sub WriteObject(ByVal element As XmlElement, ByVal obj As Object)
        For Each p In SettingProperties(obj)
            Dim value As Object = p.GetValue(obj)
            If value Is Nothing Then Continue For
            Dim child As XmlElement = element.OwnerDocument.CreateElement(p.Name)
            WriteValue(child, value)
            element.AppendChild(child)
        Next
    End Sub

    Private Function ReadValue(ByVal element As XmlElement, ByVal type As Type, ByVal current As Object) As Object
        If IsText(type) Then Return TypeDescriptor.GetConverter(type).ConvertFromInvariantString(element.InnerText)
        Dim target As Object = If(current, Activator.CreateInstance(type))
        If TypeOf target Is IList Then
            Dim list As IList = DirectCast(target, IList)
            Dim itemType As Type = If(type.IsGenericType, type.GetGenericArguments(0), GetType(String))
            list.Clear()
            For Each child As XmlElement In element.SelectNodes("Item")
                list.Add(ReadValue(child, itemType, Nothing))
            Next
        Else
            ReadObject(element, target)
        End If
        Return target
    End Function

    Private Sub ReadObject(ByVal element As XmlElement, ByVal obj As Object)
        For Each p In SettingProperties(obj)
            Dim child As XmlElement = element.Item(p.Name)
            If child Is Nothing Then Continue For
            p.SetValue(obj, ReadValue(child, p.PropertyType, If(IsText(p.PropertyType), Nothing, p.GetValue(obj))))
        Next
    End Sub
#End Region

End Class
End Namespace
