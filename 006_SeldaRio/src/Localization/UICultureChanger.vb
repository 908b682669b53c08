' Switches the application's UI and formatting cultures at run time, re-applies designer resources
' to every open form, its controls, tool strip items and non-control components, and then notifies
' listeners. ChangeCulture drives the walk. ApplyCultureToForm applies the form's own resources,
' recurses into controls through ApplyCultureToControl and finds components with GetComponents,
' whose results ApplyCultureToComponent localizes by field name. IgnoreTypes and IncludeControls
' are shared settings read during every change.
Imports System.Globalization
Imports System.Reflection
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Resources

Namespace Localization
Public Class UICultureChanger
    ''' <summary>
    ''' Raised from ChangeCulture's Finally, so listeners also hear about failed changes; the sender
    ''' is always Nothing.
    ''' </summary>
    Public Shared Event UICultureChanged(ByVal sender As Object, ByVal e As UICultureChangedEventArgs)
    ''' <summary>
    ''' Controls whose exact runtime type is listed are skipped together with their children;
    ''' subclasses are not matched.
    ''' </summary>
    Public Shared Property IgnoreTypes() As New List(Of Type)
    ''' <summary>
    ''' Extra controls refreshed after all open forms, each through the form it sits on.
    ''' </summary>
    Public Shared Property IncludeControls() As New List(Of Control)

    ''' <summary>
    ''' Private constructor: every member is shared.
    ''' </summary>
    Private Sub New()

    End Sub

    Public Shared Sub ChangeCulture(ByVal Culture As CultureInfo)
        Dim OldCulture As CultureInfo = CultureInfo.CurrentUICulture
        Try
            ' The UI culture takes the culture as given, possibly neutral. Formatting needs a
            ' specific culture, so a neutral one such as fr is widened first.
            My.Application.ChangeUICulture(Culture.Name)
            My.Application.ChangeCulture(GetSpecificCultureFromNeutralCulture(Culture).Name)

            For Each f As Form In Application.OpenForms
                ApplyCultureToForm(f)
            Next

            For Each c In IncludeControls
                ApplyCultureToControl(c)
            Next

        Catch ex As Exception
            Throw
        Finally
            ' The new culture is read back rather than taken from the argument, so if the change
            ' threw it reports the culture still in effect.
            RaiseEvent UICultureChanged(Nothing, New UICultureChangedEventArgs(OldCulture, CultureInfo.CurrentUICulture))
        End Try
    End Sub

    Public Shared Sub ChangeCulture(ByVal CultureName As String)
        ChangeCulture(New CultureInfo(CultureName))
    End Sub

    Public Shared Sub ApplyCultureToForm(ByRef Form As Form)
        Try
            Form.SuspendLayout()
            Dim Resources As New InternalComponentResourceManager(Form.GetType)
            ' "$this" is the designer's key for the form's own properties.
            Resources.ApplyResources(Form, "$this")
            Dim FormText As String = Resources.GetString("$this.Text")
            ' A missing key returns Nothing, which VB compares equal to "", so the title is kept
            ' unless a non-empty translation exists.
            If (FormText <> "") Then
                Form.Text = FormText
            End If
            ' All top-level controls share the form's manager, since the form's designer stored
            ' their values under their names.
            For Each c As Control In Form.Controls
                ApplyCultureToControl(c, c.GetType, Resources)
            Next
            ' Each component is localized in isolation; a failure in one is discarded so the rest
            ' still update.
            For Each c In GetComponents(Form, Form.GetType)
                Try
                    ApplyCultureToComponent(c)
                Catch
                End Try
            Next
        Finally
            Form.ResumeLayout(True)
        End Try
    End Sub

    ''' <summary>
    ''' The control must be on a form, because FindForm's result is used directly. The form's own
    ''' properties are re-applied too, then the control is localized with the form's resources.
    ''' </summary>
    Public Shared Sub ApplyCultureToControl(ByVal Control As Control)
        Dim Form As Form = Control.FindForm
        Dim Resources As New InternalComponentResourceManager(Form.GetType)
        Resources.ApplyResources(Form, "$this")
        ApplyCultureToControl(Control, Control.GetType, Resources)
    End Sub

    ''' <summary>
    ''' type can differ from the control's runtime type: for inherited UserControls the recursion
    ''' walks up the base types so that each level's own resources and fields are applied.
    ''' </summary>
    Public Shared Sub ApplyCultureToControl(ByVal Control As Control, ByVal type As Type, ByVal Resources As ComponentResourceManager)
        Try
            If IgnoreTypes.Contains(Control.GetType) Then
                Exit Sub
            End If
            Control.SuspendLayout()
            ' A UserControl's children were designed in its own class, so their values live in
            ' that type's resources rather than the parent's.
            If type.IsSubclassOf(GetType(UserControl)) Then
                Resources = New InternalComponentResourceManager(type)
                ' GetComponents sees only fields declared on this exact type, which is why base
                ' types are handled by the recursion below.
                For Each c In GetComponents(Control, type)
                    Try
                        ApplyCultureToComponent(c)
                    Catch
                    End Try
                Next
                ' Stops at UserControl. The base type is applied first, so the derived type's
                ' values written afterwards win.
                If Not (type.BaseType Is GetType(Control) Or type.BaseType Is GetType(UserControl)) Then
                    Try
                        ApplyCultureToControl(Control, type.BaseType, New InternalComponentResourceManager(type.BaseType))
                    Catch

                    End Try
                End If
            End If

            ' Keyed by instance name. If this type has no resources, the
            ' MissingManifestResourceException handler below silently ends the work for this
            ' control, leaving its children untouched.
            Resources.ApplyResources(Control, Control.Name)

            ' Children use the same manager, which for a UserControl is now its own.
            For Each objControl As Control In Control.Controls
                ApplyCultureToControl(objControl, objControl.GetType, Resources)
            Next

            ' Tool strip items are not in Controls, so they are walked separately; MenuStrip
            ' derives from ToolStrip.
            If TypeOf Control Is MenuStrip Then
                Dim ms As MenuStrip = Control
                For Each t As ToolStripItem In ms.Items
                    ApplyCultureToToolStripItem(t, Resources)
                Next
            ElseIf TypeOf Control Is ToolStrip Then
                Dim ts As ToolStrip = Control
                For Each t As ToolStripItem In ts.Items
                    ApplyCultureToToolStripItem(t, Resources)
                Next

            End If

        Catch ex As System.Resources.MissingManifestResourceException
            'Nichts unternehmen.
        Catch ex As Exception
            Throw
        Finally
            Control.ResumeLayout()
        End Try
    End Sub

    ''' <summary>
    ''' Items and nested drop-down items are all looked up by Name in the one resource set of the
    ''' containing control.
    ''' </summary>
    Private Shared Sub ApplyCultureToToolStripItem(ByVal Item As ToolStripItem, ByVal Resources As ComponentResourceManager)
        Resources.ApplyResources(Item, Item.Name)
        If TypeOf Item Is ToolStripMenuItem Then
            Dim mi As ToolStripMenuItem = Item
            For Each t As ToolStripItem In mi.DropDown.Items
                ApplyCultureToToolStripItem(t, Resources)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Pairs a found component with the field holding it: the field name becomes the resource key,
    ''' and the field's declaring type selects the resources.
    ''' </summary>
    Private Class FoundLocalizedObject
        Public _obj As Object
        Public Property [Object]() As Object
            Get
                Return _obj
            End Get
            Set(ByVal value As Object)
                _obj = value
            End Set
        End Property
        Public _FieldInfo As FieldInfo
        Public Property FieldInfo() As FieldInfo
            Get
                Return _FieldInfo
            End Get
            Set(ByVal value As FieldInfo)
                _FieldInfo = value
            End Set
        End Property

        Sub New(ByVal obj As Object, ByVal FieldInfo As FieldInfo)
            Me._obj = obj
            Me._FieldInfo = FieldInfo
        End Sub
    End Class

    ''' <summary>
    ''' Reflects over the instance fields, public and non-public, declared directly on type and
    ''' returns the non-null components and DataGridView columns stored there.
    ''' </summary>
    Private Shared Function GetComponents(ByVal Obj As Object, type As Type) As List(Of FoundLocalizedObject)
        Dim Components As New List(Of FoundLocalizedObject)
        'Search through all subClasses
        Dim fields As New List(Of FieldInfo)

        fields.AddRange(type.GetFields(BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly))
        For Each f In fields
            ' Controls are reached through the Controls tree instead.
            If f.FieldType.IsSubclassOf(GetType(Control)) Then
                Continue For
            End If
            ' ImageList fields are skipped outright.
            If f.FieldType Is GetType(ImageList) Then Continue For
            If f.FieldType.IsSubclassOf(GetType(Component)) Then
                Dim FieldComponent As Component = TryCast(f.GetValue(Obj), Component)
                If (FieldComponent IsNot Nothing) Then
                    Components.Add(New FoundLocalizedObject(FieldComponent, f))
                End If
            ElseIf f.FieldType.BaseType Is GetType(DataGridViewColumn) Then
                Dim FieldColumn As DataGridViewColumn = TryCast(f.GetValue(Obj), DataGridViewColumn)
                If (FieldColumn IsNot Nothing) Then
                    Components.Add(New FoundLocalizedObject(FieldColumn, f))
                End If
            End If
        Next
        Return Components
    End Function

    Private Shared Sub ApplyCultureToComponent(ByVal fndComponent As FoundLocalizedObject)

        Dim ObjectName As String = fndComponent.FieldInfo.Name

        ' VB backs a WithEvents variable Foo with a field _Foo, while the designer keys the
        ' resources by Foo.
        If ObjectName.StartsWith("_") Then
            ObjectName = ObjectName.Remove(0, 1)
        End If

        ' DeclaringType is used rather than the runtime owner, so a field from a base form reads
        ' that base form's resources.
        Dim Resources As New InternalComponentResourceManager(fndComponent.FieldInfo.DeclaringType)
        Resources.ApplyResources(fndComponent.Object, ObjectName)

        ' Recurses into the component's own declared fields; nested failures are discarded.
        For Each c In GetComponents(fndComponent.Object, fndComponent.Object.GetType)
            Try
                ApplyCultureToComponent(c)
            Catch
            End Try
        Next

    End Sub

    ''' <summary>
    ''' Specific cultures pass through unchanged. For a neutral de: if the installed UI culture is
    ''' de-CH, that is returned. Otherwise CreateSpecificCulture gives its default, such as de-DE,
    ''' and if that throws the invariant culture is used.
    ''' </summary>
    Public Shared Function GetSpecificCultureFromNeutralCulture(ByVal culture As CultureInfo) As CultureInfo
        If Not (culture.IsNeutralCulture) Then
            Return culture
        End If

        If Not (CultureInfo.InstalledUICulture.IsNeutralCulture) Then
            If (CultureInfo.InstalledUICulture.Parent.Name = culture.Name) Then
                Return CultureInfo.InstalledUICulture
            End If
        End If

        Try
            Return CultureInfo.CreateSpecificCulture(culture.Name)
        Catch ex As Exception
            Return CultureInfo.InvariantCulture
        End Try
    End Function

    ''' <summary>
    ''' en-US gives en; neutral cultures are returned as they are.
    ''' </summary>
    Public Shared Function GetNeutralCultureFromSpecificCulture(ByVal culture As CultureInfo) As CultureInfo
        If (culture.IsNeutralCulture) Then
            Return culture
        Else
            Return culture.Parent
        End If
    End Function

End Class
End Namespace
