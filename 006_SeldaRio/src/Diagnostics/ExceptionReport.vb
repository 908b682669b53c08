' Builds a snapshot of the running application for one exception: a screen capture, the exception
' itself, and details of the application and its host. GatherData fills all four parts in one
' call. The two nested info classes read their values in their own constructors, so creating them
' is enough to fill them. The report owns the captured Bitmap and releases it on Dispose. The
' screenshot can also be read and written as a Base64 JPEG string, so text-based serializers can
' carry it.
Imports SeldaRio.Extensions
Imports System.IO
Imports System.Xml.Serialization


Namespace Diagnostics
<Serializable()> _
Public Class ExceptionReport
    Implements IDisposable


#Region "Eigenschaften"

    ''' <summary>
    ''' Set once, in local time, when the object is constructed; GatherData does not refresh it, so
    ''' it marks creation rather than capture.
    ''' </summary>
    Public Property ReportTime As DateTime = Now

    ''' <summary>
    ''' Screen capture of the current application.
    ''' </summary>
    Private _ScreenShot As Bitmap
    ''' <summary>
    ''' The report owns this Bitmap and Dispose releases it, so callers should not use the returned
    ''' Bitmap after the report is disposed.
    ''' </summary>
    Public ReadOnly Property ScreenShot() As Bitmap
        Get
            Return _ScreenShot
        End Get
    End Property
    ''' <summary>
    ''' Text form of the screenshot for serializers that cannot hold a Bitmap. The get encodes the
    ''' image as JPEG and then Base64, so a round trip through the set is lossy and may not give
    ''' back the same pixels. The get needs a captured screenshot, since _ScreenShot starts as
    ''' Nothing. The set replaces the held Bitmap with one decoded from the string.
    ''' </summary>
    Public Property SchreenshotStream() As String
        Get
            Dim buffer As New MemoryStream()
            _ScreenShot.Save(buffer, Imaging.ImageFormat.Jpeg)
            Return Convert.ToBase64String(buffer.ToArray())
        End Get
        Set(ByVal value As String)
            Dim buffer As New MemoryStream(Convert.FromBase64String(value))
            ' The stream is left open because a Bitmap built from a stream keeps reading from it
            ' for its whole lifetime.
            _ScreenShot = New Bitmap(buffer)
        End Set
    End Property

    ''' <summary>
    ''' The exception on the current application.
    ''' </summary>
    Private _Exception As Exception
    ''' <summary>
    ''' ExpandableObjectConverter lets a property grid show the exception's own properties as an
    ''' expandable node instead of a single line.
    ''' </summary>
    <ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Property Exception() As Exception
        Get
            Return _Exception
        End Get
        Set(ByVal value As Exception)
            _Exception = value
        End Set
    End Property

    ''' <summary>
    ''' Application releated info, like Title, Version...
    ''' </summary>
    Private _ApplicationInfo As ExRepApplicationInfo
    <ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Property ApplicationInfo() As ExRepApplicationInfo
        Get
            Return _ApplicationInfo
        End Get
        Set(ByVal value As ExRepApplicationInfo)
            _ApplicationInfo = value
        End Set
    End Property


    ''' <summary>
    ''' Host system information, like OS, OS Version...
    ''' </summary>
    Private _HostInfo As ExRepHostInfo
    <ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Property HostInfo() As ExRepHostInfo
        Get
            Return _HostInfo
        End Get
        Set(ByVal value As ExRepHostInfo)
            _HostInfo = value
        End Set
    End Property



#End Region

#Region "Gather Information"

    ''' <summary>
    ''' Creates report with exception at given time.
    ''' </summary>
    Public Sub GatherData(ByVal Exception As Exception)

        ' store screenprint
        _ScreenShot = Printing.ScreenShotProvider.CaptureAllForms(True)
        ' The exception is stored exactly as passed; a Nothing argument is accepted and leaves the
        ' report without one.
        _Exception = Exception

        ' Each constructor reads live values at this moment, so calling GatherData again replaces
        ' both objects and the screenshot with fresh data.
        _ApplicationInfo = New ExRepApplicationInfo()
        _HostInfo = New ExRepHostInfo()
    End Sub

#End Region

#Region "Uttility Classes"

    ''' <summary>
    ''' Application related informations
    ''' </summary>
    <Serializable()> _
    <ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Class ExRepApplicationInfo

        ''' <summary>
        ''' The backing fields are public as well as their properties, so both routes read and write
        ''' the same value.
        ''' </summary>
        Public _AssemblyName As String
        Public Property AssemblyName() As String
            Get
                Return _AssemblyName
            End Get
            Set(ByVal value As String)
                _AssemblyName = value
            End Set
        End Property

        Public _ComanyName As String
        Public Property ComanyName() As String
            Get
                Return _ComanyName
            End Get
            Set(ByVal value As String)
                _ComanyName = value
            End Set
        End Property

        Public _Copyright As String
        Public Property Copyright() As String
            Get
                Return _Copyright
            End Get
            Set(ByVal value As String)
                _Copyright = value
            End Set
        End Property

        Public _Description As String
        Public Property Description() As String
            Get
                Return _Description
            End Get
            Set(ByVal value As String)
                _Description = value
            End Set
        End Property

        Public _LoadedAssemblies As ObjectModel.Collection(Of String)
        Public Property LoadedAssemblies() As ObjectModel.Collection(Of String)
            Get
                Return _LoadedAssemblies
            End Get
            Set(ByVal value As ObjectModel.Collection(Of String))
                _LoadedAssemblies = value
            End Set
        End Property

        Public _ProductName As String
        Public Property ProductName() As String
            Get
                Return _ProductName
            End Get
            Set(ByVal value As String)
                _ProductName = value
            End Set
        End Property

        Public _Title As String
        Public Property Title() As String
            Get
                Return _Title
            End Get
            Set(ByVal value As String)
                _Title = value
            End Set
        End Property

        Public _Trademark As String
        Public Property Trademark() As String
            Get
                Return _Trademark
            End Get
            Set(ByVal value As String)
                _Trademark = value
            End Set
        End Property

        Public _FileVersion As String
        Public Property FileVersion() As String
            Get
                Return _FileVersion
            End Get
            Set(ByVal value As String)
                _FileVersion = value
            End Set
        End Property

        Public _ProductVersion As String
        Public Property ProductVersion() As String
            Get
                Return _ProductVersion
            End Get
            Set(ByVal value As String)
                _ProductVersion = value
            End Set
        End Property

        Public _Workingset As String
        Public Property Workingset() As String
            Get
                Return _Workingset
            End Get
            Set(ByVal value As String)
                _Workingset = value
            End Set
        End Property

        Public _CurrentUICulture As String
        Public Property CurrentUICulture() As String
            Get
                Return _CurrentUICulture
            End Get
            Set(ByVal value As String)
                _CurrentUICulture = value
            End Set
        End Property

        Public _CurrentCulture As String
        Public Property CurrentCulture() As String
            Get
                Return _CurrentCulture
            End Get
            Set(ByVal value As String)
                _CurrentCulture = value
            End Set
        End Property

        Public _CurrentAppPath As String
        Public Property CurrentAppPath() As String
            Get
                Return _CurrentAppPath
            End Get
            Set(ByVal value As String)
                _CurrentAppPath = value
            End Set
        End Property

        Public _CLRVersion As String
        Public Property CLRVersion() As String
            Get
                Return _CLRVersion
            End Get
            Set(ByVal value As String)
                _CLRVersion = value
            End Set
        End Property

        Public _CommandLine As String
        Public Property CommandLine() As String
            Get
                Return _CommandLine
            End Get
            Set(ByVal value As String)
                _CommandLine = value
            End Set
        End Property

        ''' <summary>
        ''' Construction alone fills every property from the running process, so even an instance
        ''' created only to receive stored values holds the current process's data until its setters
        ''' overwrite it.
        ''' </summary>
        Public Sub New()
            GatherData()
        End Sub

        Public Sub GatherData()
            ' Most values come from the entry assembly's file version resource rather than its
            ' assembly attributes; for example, Description is read from the Comments field and
            ' Title from FileDescription.
            Dim Asm As Reflection.Assembly = Reflection.Assembly.GetEntryAssembly()

            ' FileVersionInfo
            Dim AsmFV As FileVersionInfo = FileVersionInfo.GetVersionInfo(Asm.Location)

            AssemblyName = Asm.FullName
            ComanyName = AsmFV.CompanyName
            Copyright = AsmFV.LegalCopyright
            Description = AsmFV.Comments
            ProductName = AsmFV.ProductName
            Title = AsmFV.FileDescription
            Trademark = AsmFV.LegalTrademarks
            FileVersion = AsmFV.FileVersion
            ProductVersion = AsmFV.ProductVersion
            ' The working set is stored in bytes as a plain number, with no unit or grouping; for
            ' example, 50 MB becomes "52428800".
            Workingset = CStr(Environment.WorkingSet)
            ' Culture names are in language-region form, for example "de-DE".
            CurrentUICulture = Globalization.CultureInfo.CurrentUICulture.ToString()
            CurrentCulture = Globalization.CultureInfo.CurrentCulture.ToString()
            ' This is the folder the application was loaded from, which can differ from the
            ' current working directory.
            CurrentAppPath = AppDomain.CurrentDomain.BaseDirectory
            CLRVersion = Environment.Version.ToString()
            CommandLine = Environment.CommandLine

            ' A new collection is built on every call, so earlier entries are not carried over.
            ' Each entry is an assembly's full display name, including version, culture and public
            ' key token.
            LoadedAssemblies = New ObjectModel.Collection(Of String)
            For Each Item As Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies()
                LoadedAssemblies.Add(Item.ToString())
            Next

        End Sub


    End Class

    ''' <summary>
    ''' Host release informations
    ''' </summary>
    <Serializable()> _
    <ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Class ExRepHostInfo

        Public _InstalledUICulture As String
        Public Property InstalledUICulture() As String
            Get
                Return _InstalledUICulture
            End Get
            Set(ByVal value As String)
                _InstalledUICulture = value
            End Set
        End Property

        Public _OSFullName As String
        Public Property OSFullName() As String
            Get
                Return _OSFullName
            End Get
            Set(ByVal value As String)
                _OSFullName = value
            End Set
        End Property

        Public _OSPlatform As String
        Public Property OSPlatform() As String
            Get
                Return _OSPlatform
            End Get
            Set(ByVal value As String)
                _OSPlatform = value
            End Set
        End Property

        Public _OSVersion As String
        Public Property OSVersion() As String
            Get
                Return _OSVersion
            End Get
            Set(ByVal value As String)
                _OSVersion = value
            End Set
        End Property

        ''' <summary>
        ''' As with the application info, values are read once in the constructor and change only
        ''' when GatherData is called again.
        ''' </summary>
        Public Sub New()
            GatherData()
        End Sub

        Public Sub GatherData()
            InstalledUICulture = Globalization.CultureInfo.InstalledUICulture.ToString()
            ' The full string combines platform, version and service pack in one line; the next
            ' two properties keep platform and version apart.
            OSFullName = Environment.OSVersion.ToString()
            OSPlatform = Environment.OSVersion.Platform.ToString()
            OSVersion = Environment.OSVersion.Version.ToString()
        End Sub
    End Class

#End Region


#Region "IDisposable Support"
    ''' <summary>
    ''' Checked in Dispose so that the screenshot is released at most once.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only the screenshot holds an unmanaged resource here; the exception and the info objects
        ' are left to the garbage collector.
        If Not Me.disposedValue Then
            If disposing Then
                If _ScreenShot IsNot Nothing Then _ScreenShot.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Visual Basic fügt diesen Code hinzu, um das Dispose-Muster richtig zu implementieren.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie oben in Dispose(ByVal disposing As Boolean) Bereinigungscode ein.
        Dispose(True)
        ' The class has no finalizer of its own, so this mainly keeps the pattern intact for a
        ' derived class that adds one.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

End Class
End Namespace
