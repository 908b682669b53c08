' Reports whether a Windows Forms control is being edited in a designer: true only when the
' control has a Site whose DesignMode is set.
Namespace Diagnostics
Public Class IDEDetector

    Public Shared Function isDesignTime(ByVal Control As System.Windows.Forms.Control) As Boolean
        Dim bReturn As Boolean = True
        If Control.Site Is Nothing Then bReturn = False

        If Control.Site IsNot Nothing Then
            If Not Control.Site.DesignMode Then bReturn = False
        End If
        Return bReturn
    End Function

    Public Shared Function isRunTime(ByVal Control As System.Windows.Forms.Control) As Boolean
        Return Not isDesignTime(Control)
    End Function

End Class
End Namespace
