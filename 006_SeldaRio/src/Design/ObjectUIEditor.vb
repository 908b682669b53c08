' Shows a property value with the design-time editor that the value's own runtime type declares
' through an EditorAttribute, and falls back to the plain UITypeEditor behavior when there is
' none. Each override first finds the value: EditValue takes it from its argument, and the others
' read it through the context's property descriptor. It then builds a new editor through
' GetEditorAttribute and GetUITypeEditor and forwards the call to it. The built editor is kept in
' _Editor, which IsDropDownResizable reads. Any exception during lookup or forwarding sends the
' call to the base class.
Imports System.ComponentModel
Imports System.Drawing.Design 

Namespace Design
    Public Class ObjectUIEditor
        Inherits UITypeEditor

        ''' <summary>
        ''' Reassigned by every override before use. It is Nothing until the first of them runs, and
        ''' Nothing again after a call whose value had no matching attribute.
        ''' </summary>
        Private _Editor As UITypeEditor

        ''' <summary>
        ''' No value is available here to resolve, so the answer depends on the editor stored by the
        ''' latest EditValue, GetEditStyle, GetPaintValueSupported or PaintValue call.
        ''' </summary>
        Public Overrides ReadOnly Property IsDropDownResizable() As Boolean
            Get
                If _Editor IsNot Nothing Then
                    Return _Editor.IsDropDownResizable
                Else
                    Return MyBase.IsDropDownResizable
                End If
            End Get
        End Property
        Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object

            Try

                _Editor = GetUITypeEditor(value)

                If _Editor IsNot Nothing Then
                    Return _Editor.EditValue(context, provider, value)
                Else
                    Return MyBase.EditValue(context, provider, value)
                End If

            Catch ex As Exception
                Return MyBase.EditValue(context, provider, value)
            End Try

        End Function
        Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle

            Try

                ' Reads the current property value, because this override is given only the
                ' context. A Nothing context or descriptor throws and lands in the Catch.
                Dim Value As Object = context.PropertyDescriptor.GetValue(context.Instance)

                _Editor = GetUITypeEditor(Value)

                If _Editor IsNot Nothing Then
                    Return _Editor.GetEditStyle(context)
                Else
                    Return MyBase.GetEditStyle(context)
                End If

            Catch ex As Exception
                Return MyBase.GetEditStyle(context)
            End Try

        End Function
        Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean

            Try

                Dim Value As Object = context.PropertyDescriptor.GetValue(context.Instance)

                _Editor = GetUITypeEditor(Value)

                If _Editor IsNot Nothing Then
                    Return _Editor.GetPaintValueSupported(context)
                Else
                    Return MyBase.GetPaintValueSupported(context)
                End If

            Catch ex As Exception
                Return MyBase.GetPaintValueSupported(context)
            End Try

        End Function
        Public Overrides Sub PaintValue(ByVal e As System.Drawing.Design.PaintValueEventArgs)

            Try

                Dim Value As Object = e.Context.PropertyDescriptor.GetValue(e.Context.Instance)

                _Editor = GetUITypeEditor(Value)

                If _Editor IsNot Nothing Then
                    _Editor.PaintValue(e)
                Else
                    MyBase.PaintValue(e)
                End If

            Catch ex As Exception
                MyBase.PaintValue(e)
            End Try

        End Sub

        Private Function GetEditorAttribute(ByVal value As Object) As System.ComponentModel.EditorAttribute

            ' A Nothing value throws here, and every caller catches it and uses the base behavior.
            Dim t As Type = value.GetType

            ' Inherited attributes count, so a subclass gets its base class's editor. When several
            ' are found, the first one for a UITypeEditor is taken.
            If t.IsDefined(GetType(EditorAttribute), True) Then
                For Each a As EditorAttribute In t.GetCustomAttributes(GetType(EditorAttribute), True)
                    ' EditorBaseTypeName is compared by resolving it to a Type. An attribute whose
                    ' base type name cannot be resolved gives Nothing and is skipped.
                    If System.Type.GetType(a.EditorBaseTypeName) Is GetType(UITypeEditor) Then Return a
                Next
                Return Nothing
            Else
                Return Nothing
            End If

        End Function
        Private Function GetUITypeEditor(ByVal value As Object) As UITypeEditor
            Return GetUITypeEditor(GetEditorAttribute(value))
        End Function
        Private Function GetUITypeEditor(ByVal EditorAttribute As EditorAttribute) As System.Drawing.Design.UITypeEditor

            If EditorAttribute IsNot Nothing Then
                ' Type.GetType returns Nothing for a name it cannot resolve, and CreateInstance
                ' then throws, which the caller's Try turns into base behavior. The editor type
                ' also needs a public parameterless constructor.
                Dim TypeOfEdit As System.Type = System.Type.GetType(EditorAttribute.EditorTypeName)
                Return DirectCast(Activator.CreateInstance(TypeOfEdit), UITypeEditor)
            Else
                Return Nothing
            End If

        End Function

    End Class
End Namespace
