' A preview dialog whose Document property reads and writes the embedded
' AdvancedPrintPreviewControl's document. The Show and ShowDialog overloads can assign a document
' first. The ShowDialog overloads are Subs, so no DialogResult reaches the caller.
Imports System.Drawing.Printing
Namespace Printing
Public Class AdvancedPrintPreviewDialog

    Public Property Document() As PrintDocument
        Get
            Return Me.AdvancedPrintPreviewControl.Document
        End Get
        Set(ByVal value As PrintDocument)
            Me.AdvancedPrintPreviewControl.Document = value
        End Set
    End Property

    Public Overloads Sub Show()
        MyBase.Show()
    End Sub
    Public Overloads Sub ShowDialog()
        MyBase.ShowDialog()
    End Sub
    Public Overloads Sub Show(ByVal document As PrintDocument)
        Me.AdvancedPrintPreviewControl.Document = document
        MyBase.Show()
    End Sub
    Public Overloads Sub ShowDialog(ByVal document As PrintDocument)
        Me.AdvancedPrintPreviewControl.Document = document
        MyBase.ShowDialog()
    End Sub

End Class
End Namespace
