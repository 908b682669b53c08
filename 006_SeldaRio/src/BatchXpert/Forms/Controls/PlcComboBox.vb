Imports System.Data.SqlClient
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration

Namespace BatchXpert.Forms.Controls
''' <summary>
''' Lists the PLCs of the BatchConfig database behind SQL, after a "Please Select" entry.
''' </summary>
Public Class PlcComboBox
    Inherits ComboBox

    Private _SQL As SqlConnection

    ''' <summary>Setting the connection loads its PLCs; Nothing leaves the list as it is.</summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property SQL As SqlConnection
        Get
            Return _SQL
        End Get
        Set(value As SqlConnection)
            _SQL = value
            If value Is Nothing Then Return
            Dim plcs = New BatchConfigReader(New BatchConfig(value)).GetPLCs()
            Items.Clear()
            Items.Add("Please Select")
            Items.AddRange(plcs.ToArray)
            SelectedIndex = 0
        End Set
    End Property

    ''' <summary>The chosen PLC, or Nothing.</summary>
    Public ReadOnly Property SelectedPLC As BatchConfiguration.PLC
        Get
            Return TryCast(SelectedItem, BatchConfiguration.PLC)
        End Get
    End Property
End Class
End Namespace
