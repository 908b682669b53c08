' Writes test batch events into the BDE database for one recipe. ContinueNumbering first moves the
' PRID and telegram counters past the highest stored values. The method then records one event
' through BatchRepWriter for every recipe step and every unit of that step's class, each carrying
' a semicolon-joined list of parameter values. ClearData empties the BDE tables and resets both
' counters. RandomizeParameterValues and the two intervention settings control the values and
' event ids that are written.
Imports SeldaRio.BatchXpert
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration
Imports SeldaRio.Commons

Namespace EngineeringTools.Database
Public Class BDETestDataBuilder

    Private _bde As BDE
    Private _bc As BatchConfig

    Public Sub New(ByVal bde As BDE, ByVal bc As BatchConfig)
        _bde = bde
        _bc = bc
    End Sub

    Private _TelegramID As Integer = 0

    ''' <summary>
    ''' Each read increments the counter, so every read uses up a number. Reading it twice, or
    ''' inspecting it in a debugger, skips telegram numbers.
    ''' </summary>
    Private ReadOnly Property TelegramID() As Integer
        Get
            _TelegramID += 1
            Return _TelegramID
        End Get
    End Property

    ''' <summary>
    ''' A fresh builder hands out 1000000, or the PRID after the highest stored one, as its first PRID.
    ''' After ClearData it restarts at 1.
    ''' </summary>
    Private _PRID As Integer = 999999

    Private ReadOnly Property PRID() As Integer
        Get
            _PRID += 1
            Return _PRID
        End Get
    End Property

    Public Sub ClearData()
        Try
            _bde.SQLConnection.Open()
            '1 delete Data from tables
            Dim DeleteSecureData As String = "delete from BDE_VAL_PARAM " &
                "delete from BDE_VAL " &
                "delete from BDE_UNIT " &
                "delete from BDE_CHARGE " &
                "delete from BDE_MANUAL_OP " &
                "delete from BDE_LOG " &
                "delete from BDE_BATCH_TRANSFER"
            Dim cmd As New SqlClient.SqlCommand(DeleteSecureData, _bde.SQLConnection)
            ' Seven full-table deletes run as one batch, so the command gets ten times its default
            ' timeout.
            cmd.CommandTimeout = 10 * cmd.CommandTimeout
            cmd.ExecuteNonQuery()
        Finally
            ' The counters are reset in Finally, so they go back to 0 even when the delete fails.
            _bde.SQLConnection.Close()
            _PRID = 0
            _TelegramID = 0
        End Try
    End Sub

    Public Sub CreateBdeDataForRecipe(BatchArea As Integer, RecipeNo As Integer, BatchNo As Integer)

        Dim recipe As BatchConfiguration.Recipe = BatchConfiguration.Recipe.GetRecipe(_bc, RecipeNo, BatchArea)
        ' This must run before batchPrid is read. For example, with a stored maximum of 1000005
        ' and _PRID at 999999, _PRID becomes 1000005 and the batch gets 1000006.
        ContinueNumbering()

        Dim repw As New BatchRepWriter(_bde)

        ' The whole recipe run shares this one PRID, while each event draws its own TelegramID.
        Dim batchPrid = PRID

        For Each rc As RecipeClass In recipe.RecipeClasses
            For Each RecStep As RecipeStep In rc.RecipeSteps
                ' Every step is recorded once per unit of its class. A class with 3 steps and 2
                ' units gives 6 events.
                For Each u As Unit In rc.Class.Units
                    Dim sb As New Text.StringBuilder
                    ' Entries alternate between the recipe value and the value drawn by
                    ' GetParameterValue. Values 5 and 7 with draws 1.5 and 2 give "5;1.5;7;2"
                    ' after the trailing separator is trimmed.
                    For Each param As RecipeParameter In RecStep.RecipeParameters
                        sb.Append(param.Value.ToString)
                        sb.Append(";")
                        sb.Append(GetParameterValue(param.Parameter).ToString)
                        sb.Append(";")
                    Next
                    ' A step without parameters leaves the builder empty, so an empty string is
                    ' recorded.
                    If sb.Length > 0 AndAlso sb(sb.Length - 1) = ";" Then
                        sb.Remove(sb.Length - 1, 1)
                    End If
                    repw.RecordBatchEvent(u.Plc.No, TelegramID, Now, u.No, batchPrid, BatchNo, recipe.No, RecStep.StepNo, RecStep.PhaseNo, GetEvnetID, sb.ToString)
                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Numbering goes on after the highest PRID and telegram already stored, so a later run, or
    ''' another builder, does not reuse them.
    ''' </summary>
    Private Sub ContinueNumbering()
        Try
            _bde.SQLConnection.Open()
            Dim cmd As New SqlClient.SqlCommand("Select MAX(PRID) from BDE_CHARGE", _bde.SQLConnection)
            Dim max As Object = cmd.ExecuteScalar()
            If Not TypeOf max Is DBNull Then _PRID = Math.Max(_PRID, CInt(max))
            cmd = New SqlClient.SqlCommand("Select MAX(TELEGR_NO) from BDE_VAL", _bde.SQLConnection)
            max = cmd.ExecuteScalar()
            If Not TypeOf max Is DBNull Then _TelegramID = Math.Max(_TelegramID, CInt(max))
        Finally
            _bde.SQLConnection.Close()
        End Try
    End Sub

    Public Property RandomizeParameterValues As Boolean = True

    Dim Rnd As New Random

    ''' <summary>
    ''' Returns 0 when randomizing is off. For enumerated parameters it picks a random stored
    ''' enumeration value. Otherwise it draws in hundredths with an exclusive upper bound: Min 1.5
    ''' and Max 3 give Next(150, 300), so results run from 1.5 to 2.99. If MinValue is above
    ''' MaxValue, Random.Next throws.
    ''' </summary>
    Private Function GetParameterValue(p As BatchConfiguration.Parameter) As Single
        If Not RandomizeParameterValues Then
            Return 0.0F
        End If

        If p.EnumNo > 0 Then
            Dim ev = New BatchConfigReader(p.BatchConfig).GetEnumerationValues(p.EnumNo)
            Return ev(Rnd.Next(0, ev.Count)).Value
        Else
            Return CSng(Rnd.Next(CInt(p.MinValue * 100.0), CInt(p.MaxValue * 100.0)) / 100.0)
        End If
    End Function

    Public Property GenerateManualInterventions As Boolean = True

    ''' <summary>
    ''' The setting is compared against draws from 0 to 99, so 0 or less never yields an
    ''' intervention and 100 or more always does.
    ''' </summary>
    Public Property PercentageInterventions As Single = 10

    ''' <summary>
    ''' Returns event id 1 unless an intervention is drawn, in which case one of the seven listed
    ''' ids is picked with equal chance.
    ''' </summary>
    Private Function GetEvnetID() As Integer
        Dim EventIDs As Integer() = {4, 5, 6, 11, 12, 13, 14}
        If Not GenerateManualInterventions Then
            Return 1
        End If
        ' Next(0, 100) yields 0 to 99 and the test is <, so a setting of 10 matches 10 of 100
        ' draws.
        If Rnd.Next(0, 100) < PercentageInterventions Then
            Return EventIDs(Rnd.Next(0, EventIDs.Length))
        End If
        Return 1
    End Function

End Class
End Namespace
