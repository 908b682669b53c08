Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("BatchXpert_Project_Engineering_Tool.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend ReadOnly Property Excel() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Excel", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property GP8_Default_AlarmClasses() As String
            Get
                Return ResourceManager.GetString("GP8_Default_AlarmClasses", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property GP8_Default_AlarmGroups() As String
            Get
                Return ResourceManager.GetString("GP8_Default_AlarmGroups", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property GP8_Default_AlarmHelpTexts() As String
            Get
                Return ResourceManager.GetString("GP8_Default_AlarmHelpTexts", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property GP8_Default_AlarmTypes() As String
            Get
                Return ResourceManager.GetString("GP8_Default_AlarmTypes", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property GP8_Default_TrendConfigTemplate() As String
            Get
                Return ResourceManager.GetString("GP8_Default_TrendConfigTemplate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property GP8_Default_TrendModuleTemplate() As String
            Get
                Return ResourceManager.GetString("GP8_Default_TrendModuleTemplate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Icon_BatchXpert_Big() As Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Icon BatchXpert Big", resourceCulture)
                Return CType(obj,Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property LOGO_SELDARIO() As Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LOGO SELDARIO", resourceCulture)
                Return CType(obj,Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Project_Engineering_Tool_Big() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Project Engineering Tool Big", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
