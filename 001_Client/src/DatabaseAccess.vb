Option Strict On
Imports LogServices
Imports LogServices.DatabaseDefs

Module DatabaseAccess
    ''' <summary>
    ''' The key is kept as four separate constants that are joined below into CRYPTKEY.
    ''' </summary>
    Private Const CRYPTKEYa As String = "KEY_PART_A"
    Private Const CRYPTKEYb As String = "KEY_PART_B"
    Private Const CRYPTKEYc As String = "KEY_PART_C"
    Private Const CRYPTKEYd As String = "KEY_PART_D"
    ''' <summary>
    ''' The parts are joined in the order C, B, D, A rather than in declaration order, so reordering
    ''' or editing any part gives a different key.
    ''' </summary>
    Const CRYPTKEY As String = CRYPTKEYc & CRYPTKEYb & CRYPTKEYd & CRYPTKEYa

    ''' <summary>
    ''' These are the codes that Log_Recipe_Event stores in eventlog.event_id. Stored rows keep the
    ''' bare number, so changing a value would change the meaning of rows already written.
    ''' </summary>
    Public Const event_id_RECIPE_PLAY_START = 100
    Public Const event_id_RECIPE_PLAY_FINISH = 101
    Public Const event_id_RECIPE_PLAY_ABORT = 102
    Public Const event_id_RECIPE_REC_START = 103
    Public Const event_id_RECIPE_REC_FINISH = 104
    Public Const event_id_REGISTERED_1st_CRACK = 105
    Public Const event_id_REGISTERED_2nd_CRACK = 106
    Public Const event_id_REGISTERED_3nxt_CRACK = 107
    Public Const event_id_TURNING_POINT = 108
    Public Const event_id_RECIPE_ACTION_EXECUTED = 109
    ''' <summary>
    ''' The recipe-driven variants sit exactly 100 above their manual counterparts. For example, 1st
    ''' crack 105 becomes 205 and turning point 108 becomes 208.
    ''' </summary>
    Public Const event_id_REGISTERED_1st_CRACK_RECIPE = 205
    Public Const event_id_REGISTERED_2nd_CRACK_RECIPE = 206
    Public Const event_id_REGISTERED_3nxt_CRACK_RECIPE = 207
    Public Const event_id_TURNING_POINT_RECIPE = 208

    Sub OpenDbConnection()
        '*******************************************
        'Purpose:   Open DataBase connection
        '
        Try
            ' The folder and file name are concatenated directly, so DbDstFolder must already end
            ' with a path separator.
            DbConnect1.ConnectionString = "Data Source= " + _
                            DbDstFolder + DbFile
            DbConnect1.Open()
            DbCommand1.Connection = DbConnect1
            ' The flags are set only after Open succeeds. On an exception only the message box
            ' appears, and DbConnectionOpen and RunMode keep their previous values.
            DbConnectionOpen = True
            Application.DoEvents()
            RunMode = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Sub CloseDbConnection()
        '*******************************************
        'Purpose:   Close DataBase connection
        '
        DbConnect1.Close()
        ' Close has no error handling, so if it throws, the exception reaches the caller and this
        ' flag stays True.
        DbConnectionOpen = False
    End Sub

    Function Log_Session_Start(ByVal Device_ID As Integer, _
                               ByVal RecipeName As String) As Long
        Dim DTstart As New clsSortableTime(Now, "")
        Dim Session_Seq As Long
        'Get next sequencenumber
        DbCommand1.CommandText = "SELECT max(session_seq) FROM sessions"
        DbReader1 = DbCommand1.ExecuteReader
        If DbReader1.Read() Then
            ' max() always returns one row, and that value is NULL when the table is empty. The
            ' first session therefore gets 1, and otherwise the next number is max + 1, so a max
            ' of 41 gives 42.
            If DbReader1.IsDBNull(0) Then
                Session_Seq = 1
            Else
                Session_Seq = DbReader1.GetInt32(0) + 1
            End If
        End If
        ' The reader is closed here because the same command and connection are reused for the
        ' INSERT that follows.
        DbReader1.Close()

        'Add session record to database file
        DbCommand1.Parameters.Clear()
        ' time_end is written as 0 to mark the session as still open until Log_Session_End sets
        ' it. Parameters are cleared first because the shared command may still hold ones from an
        ' earlier call.
        DbCommand1.CommandText = "INSERT INTO sessions " & _
            "(session_seq,device_id,time_start,time_end,recipe_name) " & _
            "VALUES(" & Session_Seq.ToString() & "," & _
            Device_ID.ToString() & "," & _
            DTstart.ToString & _
            ",0,@recipe_name)"
        ' A recipe name of Nothing is stored as an empty string.
        DbCommand1.Parameters.AddWithValue("@recipe_name", If(RecipeName, ""))
        DbCommand1.ExecuteNonQuery()
        ' The parameters are cleared again so that later commands built purely by string
        ' concatenation do not carry this parameter.
        DbCommand1.Parameters.Clear()
        ' The caller keeps this number and passes it to Log_Session_End to close the same session.
        Return Session_Seq
    End Function

    Sub Log_Session_End(ByVal Session_Seq As Long)
        Dim DTend As New clsSortableTime(Now(), "")
        Dim Count As Integer

        DbCommand1.CommandText = "SELECT count(*) FROM sessions WHERE session_seq = " & Session_Seq
        DbReader1 = DbCommand1.ExecuteReader
        If DbReader1.Read Then
            Count = DbReader1.GetInt32(0)
        End If
        DbReader1.Close()
        ' Count stays at its default of 0 if no row is read. The end time is written only when
        ' exactly one session matches, so an unknown or duplicated number changes nothing and
        ' raises no error.
        If Count = 1 Then
            DbCommand1.CommandText = "UPDATE sessions " & _
                                     "SET time_end=" & DTend.ToString & _
                                     " WHERE session_seq=" & Session_Seq
            DbCommand1.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' Appends one eventlog row stamped with the current time. Event_ID is stored as given without
    ''' being checked against the constants above, Remark goes into event_param with Nothing stored
    ''' as empty, and signal_level is always 0.
    ''' </summary>
    Sub Log_Recipe_Event(ByVal Event_ID As Integer, _
                         ByVal Device_ID As Integer, _
                         ByVal Remark As String)
        Dim DT As New clsSortableTime(Now(), "")

        DbCommand1.Parameters.Clear()
        DbCommand1.CommandText = "INSERT INTO eventlog " & _
            "(event_id,device_id,event_timestamp,event_param,signal_level) " & _
            "values(" & Event_ID.ToString & _
            "," & Device_ID.ToString & _
            "," & DT.ToString & _
            ",@event_param,0)"
        DbCommand1.Parameters.AddWithValue("@event_param", If(Remark, ""))
        DbCommand1.ExecuteNonQuery()
        DbCommand1.Parameters.Clear()
    End Sub

End Module
