' Fills BDE_CHARGE and BDE_BATCH_TRANSFER with random batches and transfers that form a graph for
' batch trace display. CreateRandomDataTraceGraph opens the connection and continues PRID and
' telegram numbering from the stored maxima. It then inserts the batches, followed by
' batch-to-batch, inbound (source 0) and outbound (destination 0) transfers. InsertBatch and
' InsertTransfer need that connection to be open already. The SQL templates are built once in the
' constructor and filled by String.Format, while timestamps go in as command parameters.
Imports SeldaRio.BatchXpert
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.Commons

Namespace EngineeringTools.Database
Public Class BatchTraceTestDataBuilder
    Private _bde As BDE
    ''' <summary>
    ''' Every random draw in this class goes through this instance.
    ''' </summary>
    Private Rnd As New Random()

    ''' <summary>
    ''' Creates a BatchTraceTestDataBuilder for the BDE database.
    ''' </summary>
    ''' <param name="bde">BDE ConnectionString</param>
    Public Sub New(ByVal bde As BDE)
        _bde = bde
        ' {0} receives the PRID and {1} goes into the CHARGE column. Area, program numbers, texts
        ' and TIME_ID are fixed literals.
        InsertBatchQuery = <String>INSERT INTO [dbo].[BDE_CHARGE]
                                                                           ([PRID]
                                                                           ,[AREA_NO]
                                                                           ,[CHARGE]
                                                                           ,[PROG_NO]
                                                                           ,[TIME_ID]
                                                                           ,[AREA_TEXT_0]
                                                                           ,[AREA_TEXT_1]
                                                                           ,[AREA_TEXT_2]
                                                                           ,[PROG_TEXT_0]
                                                                           ,[PROG_TEXT_1]
                                                                           ,[PROG_TEXT_2])
                                                                     VALUES
                                                                           ({0}
                                                                           ,1
                                                                           ,{1}
                                                                           ,1
                                                                           ,'02.12.2015'
                                                                           ,'Area'
                                                                           ,'Area'
                                                                           ,'Area'
                                                                           ,'Prog'
                                                                           ,'Prog'
                                                                           ,'Prog')</String>

        ' The placeholders are: {0} telegram number, {3} transfer id, {4} source PRID, {5}
        ' destination PRID, {6} material type text, {7} material text, {8} VAL, {9} transfer type.
        ' Slots {1} and {2} do not appear; the start and end times come from the two named
        ' parameters. MATERIAL_TYPE is fixed at 9999.
        InsertBatchTransferQuery = <String>INSERT INTO [dbo].[BDE_BATCH_TRANSFER]
                                                                           ([TELEGR_NO]
                                                                           ,[TIME_ID_START]
                                                                           ,[TIME_ID_END]
                                                                           ,[TRANSFER_ID]
                                                                           ,[STATUS]
                                                                           ,[SOURCE_PRID]
                                                                           ,[SOURCE_START_ID]
                                                                           ,[SOURCE_END_ID]
                                                                           ,[DEST_PRID]
                                                                           ,[DEST_START_ID]
                                                                           ,[DEST_END_ID]
                                                                           ,[MATERIAL_BASIC]
                                                                           ,[MATERIAL_BASIC_TEXT_0]
                                                                           ,[MATERIAL_BASIC_TEXT_1]
                                                                           ,[MATERIAL_BASIC_TEXT_2]
                                                                           ,[MATERIAL_TYPE]
                                                                           ,[MATERIAL_TYPE_TEXT_0]
                                                                           ,[MATERIAL_TYPE_TEXT_1]
                                                                           ,[MATERIAL_TYPE_TEXT_2]
                                                                           ,[MATERIAL_ID]
                                                                           ,[MATERIAL_TEXT_0]
                                                                           ,[MATERIAL_TEXT_1]
                                                                           ,[MATERIAL_TEXT_2]
                                                                           ,[VAL]
                                                                           ,[SHARE]
                                                                           ,[TRANSFER_TYPE])
                                                                        VALUES
                                                                           ({0}
                                                                           ,@TIME_ID_START
                                                                           ,@TIME_ID_END
                                                                           ,{3}
                                                                           ,1
                                                                           ,{4}
                                                                           ,0
                                                                           ,0
                                                                           ,{5}
                                                                           ,0
                                                                           ,0
                                                                           ,0
                                                                           ,'{6}'
                                                                           ,'{6}'
                                                                           ,'{6}'
                                                                           ,9999
                                                                           ,'{6}'
                                                                           ,'{6}'
                                                                           ,'{6}'
                                                                           ,0
                                                                           ,'{7}'
                                                                           ,'{7}'
                                                                           ,'{7}'
                                                                           ,{8}
                                                                           ,0
                                                                           ,{9})</String>


    End Sub

    ''' <summary>
    ''' Clears DB tables Batch Trace only
    ''' </summary>
    Public Sub ClearData()
        Try
            _bde.SQLConnection.Open()
            '1 delete Data from tables
            Dim sql = "Delete from BDE_BATCH_TRANSFER"
            ' Transfers are deleted before batches, and the other BDE tables are left alone.
            Dim cmd As New SqlClient.SqlCommand(sql, _bde.SQLConnection)
            cmd.ExecuteNonQuery()

            sql = "Delete from BDE_CHARGE"
            cmd = New SqlClient.SqlCommand(sql, _bde.SQLConnection)
            cmd.ExecuteNonQuery()
        Finally
            _bde.SQLConnection.Close()
            ' Both counters are reset even if a delete fails. The shared TransID is not reset.
            _PRID = 0
            _TelegramID = 0
        End Try
    End Sub

    ' Values for SQL insert command
    Private _TelegramID As Integer = 0
    ''' <summary>
    ''' This counter is shared by all instances in the process. It is neither read from the database
    ''' nor reset by ClearData, so transfer ids keep rising across runs within one process.
    ''' </summary>
    Private Shared TransID As Integer = 0
    Private ReadOnly InsertBatchQuery As String
    Private ReadOnly InsertBatchTransferQuery As String
    ''' <summary>
    ''' One of these names is drawn for each transfer and used in both material text groups.
    ''' </summary>
    Private ReadOnly TestMaterialTypes() As String = {"Malt", "Hops", "Wort", "Weak Wort", "Treber", "Water", "Espumante"}
    Private R As New Random()

    ''' <summary>
    ''' Each read takes the next number. Batches and transfers both draw from this same counter.
    ''' </summary>
    Private ReadOnly Property TelegramID() As Integer
        Get
            _TelegramID += 1
            Return _TelegramID
        End Get
    End Property

    Private _PRID As Integer = 0

    Private ReadOnly Property PRID() As Integer
        Get
            _PRID += 1
            Return _PRID
        End Get
    End Property

    ''' <summary>
    ''' Creates Batch Trace Data to visualize the graph
    ''' </summary>
    ''' <param name="BatchCount">Count of containers to generate</param>
    ''' <param name="BtBConnections">Count of batch to batch connections</param>
    ''' <param name="InBoundConnections">Start Linked with start node</param>
    ''' <param name="OutBoundConnections">Linked with End Node</param>
    Public Sub CreateRandomDataTraceGraph(ByVal BatchCount As Integer, ByVal BtBConnections As Integer, ByVal InBoundConnections As Integer, ByVal OutBoundConnections As Integer)
        Dim Ids As New List(Of Integer)()
        Try
            ' The connection stays open for the whole run because InsertBatch and InsertTransfer
            ' use it without opening it.
            _bde.SQLConnection.Open()
            Dim cmd As New SqlClient.SqlCommand("Select MAX(PRID) from BDE_CHARGE", _bde.SQLConnection)
            ' MAX over an empty table returns DBNull, so numbering starts at 0 and the first PRID
            ' is 1. Each ExecuteScalar call runs the query again.
            If TypeOf cmd.ExecuteScalar() Is DBNull Then
                _PRID = 0
            Else
                _PRID = CInt(cmd.ExecuteScalar())
            End If
            ' The starting telegram number comes only from BDE_BATCH_TRANSFER, although
            ' InsertBatch also takes numbers from the same counter.
            cmd = New SqlClient.SqlCommand("Select MAX(TELEGR_NO) from BDE_BATCH_TRANSFER", _bde.SQLConnection)
            If TypeOf cmd.ExecuteScalar() Is DBNull Then
                _TelegramID = 0
            Else
                _TelegramID = CInt(cmd.ExecuteScalar())
            End If
            ' PRIDs are consecutive. A stored maximum of 40 and BatchCount 3 give batches 41, 42
            ' and 43.
            For i = 1 To BatchCount
                Dim batchPrid = PRID
                Ids.Add(batchPrid)
                InsertBatch(batchPrid)
            Next

            ' Keys are directed "source:dest" strings, so "41:43" and "43:41" are both allowed. A
            ' repeated pair is skipped but still uses up an iteration, so fewer than
            ' BtBConnections transfers may be written.
            Dim ConStringPairs As New HashSet(Of String)()
            ' Fewer than two batches give no batch-to-batch transfers, since the loop below could
            ' never draw two different indices.
            For i = 1 To If(Ids.Count > 1, BtBConnections, 0)
                Dim ia = Rnd.Next(Ids.Count)
                Dim ib = Rnd.Next(Ids.Count)
                ' Both indices are redrawn until they differ, which rules out a batch transferring
                ' to itself.
                While ia = ib
                    ia = Rnd.Next(Ids.Count)
                    ib = Rnd.Next(Ids.Count)
                End While
                Dim constring As String = Ids(ia) & ":" & Ids(ib)
                If Not ConStringPairs.Contains(constring) Then
                    ConStringPairs.Add(constring)
                    ' Type 2 is used for batch-to-batch rows, 1 for rows with source 0 and 3 for
                    ' rows with destination 0.
                    InsertTransfer(Ids(ia), Ids(ib), 2)
                End If
            Next
            ' Ids must not be empty here.
            For i = 1 To InBoundConnections
                Dim ia = Rnd.Next(Ids.Count)
                ' Inbound transfers are not deduplicated, so one batch can receive several.
                InsertTransfer(0, Ids(ia), 1)
            Next
            ' The same batch may be picked more than once.
            For i = 1 To OutBoundConnections
                Dim ia = Rnd.Next(Ids.Count)
                InsertTransfer(Ids(ia), 0, 3)
            Next

        Finally
            ' Closing in Finally still keeps every row inserted before an exception.
            _bde.SQLConnection.Close()

        End Try
    End Sub

    ''' <summary>
    ''' Create Batch Transfer Data
    ''' </summary>
    ''' <param name="SourcePrid">SourceID (0 for external source)</param>
    ''' <param name="DesPrid">Des Source Prid (0 etc)</param>
    Private Sub InsertTransfer(ByVal SourcePrid As Integer, ByVal DesPrid As Integer, ByVal TransferType As Integer)
        ' The id is copied once so TRANSFER_ID and the material text agree. TransID 7 with "Hops"
        ' gives the material text "Hops7".
        TransID += 1
        Dim localTransId = TransID
        Dim randMatType As String = TestMaterialTypes(Rnd.Next(TestMaterialTypes.Length))
        ' Nothing fills the unused slots 1 and 2. VAL is drawn from 0 to 99.
        Dim query = String.Format(InsertBatchTransferQuery, TelegramID, Nothing, Nothing, localTransId, SourcePrid, DesPrid, randMatType, randMatType & localTransId, Rnd.Next(100), TransferType)
        Dim cmd As New SqlClient.SqlCommand(query, _bde.SQLConnection)
        ' The times go in as typed parameters instead of formatted text. The end is set five
        ' minutes after start, with Now read separately for each.
        cmd.Parameters.AddWithValue("@TIME_ID_START", Now)
        cmd.Parameters.AddWithValue("@TIME_ID_END", Now.AddMinutes(5))
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Creates Batch Prid + Tel. Number
    ''' </summary>
    ''' <param name="batchPrid">BDE Prid</param>
    Private Sub InsertBatch(ByVal batchPrid As Integer)
        ' The telegram number is written into BDE_CHARGE.CHARGE, so each batch uses up one
        ' telegram number.
        Dim query = String.Format(InsertBatchQuery, batchPrid, TelegramID)
        Dim cmd As New SqlClient.SqlCommand(query, _bde.SQLConnection)
        cmd.ExecuteNonQuery()
    End Sub

End Class
End Namespace
