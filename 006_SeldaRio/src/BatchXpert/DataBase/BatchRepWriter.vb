Imports System.Data.SqlClient
Imports System.Globalization

Namespace BatchXpert.DataBase
''' <summary>
''' Records batch events into the BDE as the PLCs report them: the batch, the unit taking part,
''' the event of the step with its parameter values, and manual interventions.
''' </summary>
Public Class BatchRepWriter

    Private ReadOnly _bde As BDE

    Public Sub New(ByVal bde As BDE)
        _bde = bde
    End Sub

    ''' <summary>
    ''' parameters holds pairs of set point and actual value separated by ";", e.g. "5;3.2;7;0".
    ''' Event 1 is the normal end of a step; any other event is a manual intervention.
    ''' </summary>
    Public Sub RecordBatchEvent(ByVal plcNo As Integer, ByVal telegramNo As Integer, ByVal time As DateTime, ByVal unitNo As Integer, ByVal prid As Integer, ByVal batchNo As Integer,
                                ByVal recipeNo As Integer, ByVal stepNo As Integer, ByVal phaseNo As Integer, ByVal eventId As Integer, ByVal parameters As String)
        Dim connection As SqlConnection = _bde.SQLConnection
        Dim wasClosed As Boolean = connection.State <> ConnectionState.Open
        If wasClosed Then connection.Open()
        Try
            Dim values As New Dictionary(Of String, Object) From {
                {"@PLC_NO", plcNo}, {"@TELEGR_NO", telegramNo}, {"@TIME_ID", time}, {"@UNIT_NO", unitNo}, {"@PRID", prid}, {"@CHARGE", batchNo},
                {"@PROG_NO", recipeNo}, {"@STEP_NO", stepNo}, {"@PHASE_NO", phaseNo}, {"@EVENT_ID", eventId}}
            Execute(connection, "IF NOT EXISTS (SELECT PRID FROM BDE_CHARGE WHERE PRID = @PRID) INSERT INTO BDE_CHARGE (PRID, CHARGE, PROG_NO, TIME_ID) VALUES (@PRID, @CHARGE, @PROG_NO, @TIME_ID)", values)
            Execute(connection, "IF NOT EXISTS (SELECT PRID FROM BDE_UNIT WHERE PRID = @PRID AND PLC_NO = @PLC_NO AND UNIT_NO = @UNIT_NO) INSERT INTO BDE_UNIT (PRID, PLC_NO, UNIT_NO) VALUES (@PRID, @PLC_NO, @UNIT_NO)", values)
            Execute(connection, "INSERT INTO BDE_VAL (TELEGR_NO, PLC_NO, TIME_ID, UNIT_NO, PRID, CHARGE, PROG_NO, STEP_NO, PHASE_NO, EVENT_ID) VALUES (@TELEGR_NO, @PLC_NO, @TIME_ID, @UNIT_NO, @PRID, @CHARGE, @PROG_NO, @STEP_NO, @PHASE_NO, @EVENT_ID)", values)
            Dim parts As String() = If(String.IsNullOrEmpty(parameters), {}, parameters.Split(";"c))
            For i As Integer = 0 To parts.Length - 2 Step 2
                values("@PARAM_INDEX") = i \ 2
                values("@SETPOINT") = Double.Parse(parts(i), CultureInfo.CurrentCulture)
                values("@ACTUAL") = Double.Parse(parts(i + 1), CultureInfo.CurrentCulture)
                Execute(connection, "INSERT INTO BDE_VAL_PARAM (TELEGR_NO, PLC_NO, PARAM_INDEX, SETPOINT, ACTUAL) VALUES (@TELEGR_NO, @PLC_NO, @PARAM_INDEX, @SETPOINT, @ACTUAL)", values)
            Next
            If eventId <> 1 Then Execute(connection, "INSERT INTO BDE_MANUAL_OP (TELEGR_NO, PLC_NO, EVENT_ID) VALUES (@TELEGR_NO, @PLC_NO, @EVENT_ID)", values)
        Finally
            If wasClosed Then connection.Close()
        End Try
    End Sub

    Private Shared Sub Execute(ByVal connection As SqlConnection, ByVal sql As String, ByVal values As Dictionary(Of String, Object))
        Using command As New SqlCommand(sql, connection)
            For Each value In values
                If sql.Contains(value.Key) Then command.Parameters.AddWithValue(value.Key, value.Value)
            Next
            command.ExecuteNonQuery()
        End Using
    End Sub
End Class
End Namespace
