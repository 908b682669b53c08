' A Windows Forms screen that fills a database with random batch trace test data, clears it, and
' shows the resulting tables. Both constructors give the builder the same BDE object that
' RefreshView queries directly. On load, and after each successful create or clear, RefreshView
' rebuilds two grid tabs from fresh SELECTs of BDE_CHARGE and BDE_BATCH_TRANSFER. Exceptions in
' the button handlers are shown in a message box instead of propagating.
Imports System.Data.SqlClient
Namespace EngineeringTools.Database
Public Class BatchTraceTestDataGenerator
    ''' <summary>
    ''' Shared by the builder and the grid queries, so both use one connection.
    ''' </summary>
    Private _bde As SeldaRio.BatchXpert.DataBase.BDE
    Private BatchTraceTestDataBuilder As BatchTraceTestDataBuilder
    Public Sub New()
        Me.InitializeComponent()
        Me._bde = New SeldaRio.BatchXpert.DataBase.BDE()
        Me.BatchTraceTestDataBuilder = New BatchTraceTestDataBuilder(_bde)
    End Sub

    ''' <summary>
    ''' Lets a caller supply an existing BDE instead of creating a new one.
    ''' </summary>
    Public Sub New(bde As SeldaRio.BatchXpert.DataBase.BDE)
        Me.InitializeComponent()
        Me._bde = bde
        Me.BatchTraceTestDataBuilder = New BatchTraceTestDataBuilder(_bde)
    End Sub


    Private Sub HandleError(ex As Exception)
        MsgBox(ex.Message)
    End Sub

    Private Sub RefreshView()
        ' Pages are copied to a list first because Clear empties the collection, and they are
        ' disposed afterward so old grids are released.
        Dim oldPages As List(Of TabPage) = Me.TabControl1.TabPages.Cast(Of TabPage).ToList()
        Me.TabControl1.TabPages.Clear()
        For Each oldPage As TabPage In oldPages
            oldPage.Dispose()
        Next
        Dim page As TabPage = New TabPage()
        Dim gView As DataGridView = New DataGridView()
        Dim table = New DataTable()
        Dim command = New SqlCommand("Select * from BDE_CHARGE", _bde.SQLConnection)
        Dim da As SqlDataAdapter = New SqlDataAdapter(command)
        ' Fill opens a closed connection itself and closes it again afterward.
        da.Fill(table)
        Dim bindSource As BindingSource = New BindingSource()
        bindSource.DataSource = table
        gView.DataSource = bindSource

        page.Controls.Add(gView)
        gView.Visible = True
        gView.Dock = DockStyle.Fill
        gView.EnableHeadersVisualStyles = True
        page.Name = "BDE_CHARGE"
        page.Text = page.Name
        Me.TabControl1.TabPages.Add(page)

        ' Repeats the same steps for the transfer table; each tab's name doubles as its caption.
        page = New TabPage()
        gView = New DataGridView()
        table = New DataTable
        command = New SqlCommand("Select * from BDE_BATCH_TRANSFER", _bde.SQLConnection)
        da = New SqlDataAdapter(command)
        da.Fill(table)
        bindSource = New BindingSource()
        bindSource.DataSource = table
        gView.DataSource = bindSource

        page.Controls.Add(gView)
        gView.Visible = True
        gView.Dock = DockStyle.Fill
        gView.EnableHeadersVisualStyles = True
        page.Name = "BDE_BATCH_TRANSFER"
        page.Text = page.Name
        Me.TabControl1.TabPages.Add(page)
    End Sub

    ''' <summary>
    ''' The grids show current data before any button is used.
    ''' </summary>
    Private Sub BatchTraceTestDataGenerator_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RefreshView()
    End Sub

    Private Sub ButtonClearData_Click(sender As Object, e As EventArgs) Handles ButtonClearData.Click
        Try
            ' Only OK continues; Cancel or closing the dialog leaves the data untouched.
            Dim answer = MsgBox("this action deletes ALL batch trace data, not only the generated test data. DO NOT do this on production databases! continue?", MsgBoxStyle.Critical Or MsgBoxStyle.OkCancel, "WARNINT")
            If answer <> MsgBoxResult.Ok Then
                Exit Sub
            End If

            BatchTraceTestDataBuilder.ClearData()
            RefreshView()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub ButtonCreateTestData_Click(sender As Object, e As EventArgs) Handles ButtonCreateTestData.Click
        Try
            ' Each Decimal is rounded to an Int32; an out-of-range value throws and is reported by
            ' HandleError, and RefreshView then does not run.
            BatchTraceTestDataBuilder.CreateRandomDataTraceGraph(Convert.ToInt32(NumericUpDownBatches.Value), Convert.ToInt32(NumericUpDownBtB.Value), Convert.ToInt32(NumericUpDownInbound.Value), Convert.ToInt32(NumericUpDownOutBound.Value))
            RefreshView()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
End Class
End Namespace
