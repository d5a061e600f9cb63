Imports LogServices.RealtimeData

''' <summary>
''' The RoR recipe editor beside the roaster panel: name, New, Load and Save in RecipePath, the
''' state buttons, fast forward and reverse, cracks, the actions dialog and the curve. A one-second
''' timer hands the recipe the roaster's live values from the Server; the setpoints and commands
''' the recipe asks for are written back. Play and record run as a session with recipe events.
''' </summary>
Public Class usrRecipeEditor_RoR
    ''' <summary>Seconds moved by one click on fast forward or reverse.</summary>
    Private Const FAST_STEP As Integer = 30

    Public WithEvents CurrentRecipe As New clsRecipe_by_RoR(RecipePath)
    Public OpcResource As String = ""
    Public Device_ID As Integer
    ''' <summary>The trend that shows the run; it is switched to Recipe_Rec_or_Play meanwhile.</summary>
    Public Trend As usrTrendMod_Paneled

    ' The tags the roaster panel reads and writes: setpoints air 58, fan speed 63, drum speed 62,
    ' power 64, drum pressure 61; actual air 1, bean 2, rate of rise 78; roaster command 77.
    Private ReadOnly LiveTags() As String = {"58", "63", "62", "64", "61", "1", "2", "78", "77"}
    Private Live(8) As Single
    Private RJ_ReadLive, RJ_WriteSetp, RJ_WriteCommand As RemoteJob
    Private PendingSetp() As String
    Private PendingCommands As New Queue(Of String()())
    ''' <summary>Setpoint tag and value of each Override_Setpoint_* action executed in this run.</summary>
    Private SetpointOverrides As New Dictionary(Of String, String)
    Private Session_Seq As Long
    Private LoggedMarkers As New ArrayList

    Public Sub New()
        InitializeComponent()
        RJ_ReadLive = New RemoteJob
        RJ_WriteSetp = New RemoteJob
        RJ_WriteCommand = New RemoteJob
        RealtimeClient.JobList.Add(RJ_ReadLive)
        RealtimeClient.JobList.Add(RJ_WriteSetp)
        RealtimeClient.JobList.Add(RJ_WriteCommand)
        CB_Name.Text = CurrentRecipe.RecipeName
        RecipeChanged()
    End Sub

    Private Sub usrRecipeEditor_RoR_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RJ_ReadLive.DisposeRequest = True
        RJ_WriteSetp.DisposeRequest = True
        RJ_WriteCommand.DisposeRequest = True
    End Sub

    ''' <summary>
    ''' Like the roaster panel, a roaster with a drum pressure setpoint takes fan or pressure values
    ''' there (tag 61); one without takes them as fan speed (tag 63).
    ''' </summary>
    Private ReadOnly Property FanOrPressureTag() As String
        Get
            If Live(4) <> -999 Then Return "61" Else Return "63"
        End Get
    End Property

    Private Sub Tmr_1s_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tmr_1s.Tick
        If RJ_ReadLive.IsDone Then
            For i As Integer = 0 To LiveTags.Length - 1
                Live(i) = CSng(Val(RJ_ReadLive.JobResults(i)))
            Next
        End If
        CurrentRecipe.TmrTick_1s(Live(0), If(Live(4) <> -999, Live(4), Live(1)), Live(2), Live(3), Live(8), Live(5), Live(6), Live(7))
        SendPending()
        RJ_ReadLive.StartJob(JobTypeNr.Source2_ReadPlcValues, OpcResource, LiveTags)
        ShowTime()
        ' The progress bar moves while playing.
        PB_Curve.Invalidate()
    End Sub

    ''' <summary>
    ''' The newest setpoints go out as soon as their job is free; commands go one a job, in order,
    ''' so that each reaches tag 77 on its own.
    ''' </summary>
    Private Sub SendPending()
        If IsSomething(PendingSetp) And Not (RJ_WriteSetp.IsPosted Or RJ_WriteSetp.IsSent) Then
            Dim Tags() As String = {"58", FanOrPressureTag, "62", "64"}
            ' An override holds its setpoint for the rest of the run (the edit dialog makes it infinite).
            For i As Integer = 0 To Tags.Length - 1
                If SetpointOverrides.ContainsKey(Tags(i)) Then PendingSetp(i) = SetpointOverrides(Tags(i))
            Next
            RJ_WriteSetp.StartJob(JobTypeNr.Source3_WritePlcValues, OpcResource, Tags, PendingSetp)
            PendingSetp = Nothing
        End If
        If PendingCommands.Count > 0 And Not (RJ_WriteCommand.IsPosted Or RJ_WriteCommand.IsSent) Then
            Dim Command()() As String = PendingCommands.Dequeue
            RJ_WriteCommand.StartJob(JobTypeNr.Source3_WritePlcValues, OpcResource, Command(0), Command(1))
        End If
    End Sub

    Private Sub CurrentRecipe_SetpointChange(ByVal NewSp_Air As Integer, ByVal NewFanSpeed_or_DrumPressure As Integer, ByVal NewDrumSpeed As Integer, ByVal NewPowerSetp As Integer) Handles CurrentRecipe.SetpointChange
        PendingSetp = New String() {CStr(NewSp_Air), CStr(NewFanSpeed_or_DrumPressure), CStr(NewDrumSpeed), CStr(NewPowerSetp)}
        SendPending()
    End Sub

    Private Sub CurrentRecipe_RecipeActionRequested(ByVal RA As clsRecipe_by_RoR.clsRecipeAction) Handles CurrentRecipe.RecipeActionRequested
        Dim Tags As New List(Of String) From {"77"}
        Dim Values As New List(Of String) From {CStr(CInt(RA.ActionType))}
        Select Case RA.ActionType
            Case tRoasterCommands.Override_Setpoint_Air
                Tags.Add("58")
            Case tRoasterCommands.Override_Setpoint_Power
                Tags.Add("64")
            Case tRoasterCommands.Override_Setpoint_Drumspeed
                Tags.Add("62")
            Case tRoasterCommands.Override_Setpoint_ExhaustFan
                Tags.Add(FanOrPressureTag)
        End Select
        If Tags.Count > 1 Then
            Values.Add(CStr(RA.ActionParameter))
            SetpointOverrides(Tags(1)) = Values(1)
        End If
        PendingCommands.Enqueue(New String()() {Tags.ToArray, Values.ToArray})
        SendPending()
        LogEvent(event_id_RECIPE_ACTION_EXECUTED, RoasterCommands_Description(RA.ActionType))
    End Sub

    ''' <summary>
    ''' Beeps, and logs each turning point or crack marker of the recipe that play reaches.
    ''' </summary>
    Private Sub CurrentRecipe_BuzzerRequested() Handles CurrentRecipe.BuzzerRequested
        Beep()
        For Each BP As clsRecipe_by_RoR.clsBuzzerPoint In CurrentRecipe.BuzzerPoints
            If BP.BuzzerFired And Not LoggedMarkers.Contains(BP) Then
                LoggedMarkers.Add(BP)
                Select Case BP.Identifier
                    Case clsRecipe_by_RoR.EVENT_IDENTIFIERS.IDENTIFIER_TP
                        LogEvent(event_id_TURNING_POINT_RECIPE, "")
                    Case clsRecipe_by_RoR.EVENT_IDENTIFIERS.IDENTIFIER_CR1
                        LogEvent(event_id_REGISTERED_1st_CRACK_RECIPE, "")
                    Case clsRecipe_by_RoR.EVENT_IDENTIFIERS.IDENTIFIER_CR2
                        LogEvent(event_id_REGISTERED_2nd_CRACK_RECIPE, "")
                    Case clsRecipe_by_RoR.EVENT_IDENTIFIERS.IDENTIFIER_CR3
                        LogEvent(event_id_REGISTERED_3nxt_CRACK_RECIPE, "")
                End Select
            End If
        Next
    End Sub

    Private Sub CurrentRecipe_TurningPointFound() Handles CurrentRecipe.TurningPointFound
        LogEvent(event_id_TURNING_POINT, "")
        PB_Curve.Invalidate()
    End Sub

    Private Sub CurrentRecipe_RecipeFinished() Handles CurrentRecipe.RecipeFinished
        EndRun(event_id_RECIPE_PLAY_FINISH)
    End Sub

    Private Sub CurrentRecipe_Changed() Handles CurrentRecipe.RecipeContentsChanged, CurrentRecipe.RecipeStateChanged
        RecipeChanged()
    End Sub

#Region "Run"
    Private Sub LogEvent(ByVal Event_ID As Integer, ByVal Remark As String)
        If DbConnectionOpen Then Log_Recipe_Event(Event_ID, Device_ID, Remark)
    End Sub

    ''' <summary>
    ''' Opens the session with its start event and shows the run on the trend for Duration_s.
    ''' </summary>
    Private Sub StartRun(ByVal Event_ID As Integer, ByVal Duration_s As Integer)
        If DbConnectionOpen Then Session_Seq = Log_Session_Start(Device_ID, CurrentRecipe.RecipeName)
        LogEvent(Event_ID, CurrentRecipe.RecipeName)
        LoggedMarkers.Clear()
        SetpointOverrides.Clear()
        If IsSomething(Trend) Then
            Trend.TrendCore.RecipePlayback_StartTime = Now
            Trend.TrendCore.RecipePlayback_TotalDuration = TimeSpan.FromSeconds(Duration_s)
            Trend.TrendCore.TimingModus = clsTrendPen.tTimingModus.Recipe_Rec_or_Play
        End If
    End Sub

    Private Sub EndRun(ByVal Event_ID As Integer)
        LogEvent(Event_ID, CurrentRecipe.RecipeName)
        If DbConnectionOpen Then Log_Session_End(Session_Seq)
        Session_Seq = 0
        SetpointOverrides.Clear()
        If IsSomething(Trend) Then Trend.TrendCore.TimingModus = clsTrendPen.tTimingModus.RealTime
    End Sub
#End Region

#Region "Buttons"
    Private Sub CB_Name_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB_Name.TextChanged
        CurrentRecipe.RecipeName = CB_Name.Text
    End Sub

    Private Sub CB_Name_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB_Name.DropDown
        CB_Name.Items.Clear()
        CB_Name.Items.AddRange(RecipeNames(clsRecipe_by_RoR.DEFAULT_EXTENSION))
    End Sub

    Private Sub BT_New_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_New.Click
        CurrentRecipe = New clsRecipe_by_RoR(RecipePath)
        CB_Name.Text = CurrentRecipe.RecipeName
        RecipeChanged()
    End Sub

    Private Sub BT_Load_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Load.Click
        CurrentRecipe.LoadRecipe(RecipePath & "\" & CB_Name.Text & clsRecipe_by_RoR.DEFAULT_EXTENSION)
    End Sub

    Private Sub BT_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Save.Click
        CurrentRecipe.SaveRecipe()
    End Sub

    Private Sub BT_Record_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Record.Click
        StartRun(event_id_RECIPE_REC_START, RecipeDuration * 60)
        CurrentRecipe.CurrentState = clsRecipe_by_RoR.STATES.RECORDING
    End Sub

    Private Sub BT_Play_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Play.Click
        ' After a pause play resumes the run; otherwise it starts one.
        If Not CurrentRecipe.CurrentState = clsRecipe_by_RoR.STATES.PAUSE Then
            StartRun(event_id_RECIPE_PLAY_START, CurrentRecipe.TotalTime)
        End If
        CurrentRecipe.CurrentState = clsRecipe_by_RoR.STATES.PLAY
    End Sub

    Private Sub BT_Pause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Pause.Click
        CurrentRecipe.CurrentState = clsRecipe_by_RoR.STATES.PAUSE
    End Sub

    Private Sub BT_Stop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Stop.Click
        Dim Event_ID As Integer = event_id_RECIPE_PLAY_ABORT
        If CurrentRecipe.CurrentState = clsRecipe_by_RoR.STATES.RECORDING Then Event_ID = event_id_RECIPE_REC_FINISH
        EndRun(Event_ID)
        CurrentRecipe.CurrentState = clsRecipe_by_RoR.STATES.STOPPED
    End Sub

    Private Sub BT_Rev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Rev.Click
        CurrentRecipe.Fast_Fwd_Rev(-FAST_STEP)
        RecipeChanged()
    End Sub

    Private Sub BT_Fwd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Fwd.Click
        CurrentRecipe.Fast_Fwd_Rev(FAST_STEP)
        RecipeChanged()
    End Sub

    Private Sub BT_Crack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Crack.Click
        CurrentRecipe.RegisterCrack()
        Select Case CurrentRecipe.NrOfRegisteredCracks
            Case 1
                LogEvent(event_id_REGISTERED_1st_CRACK, "")
            Case 2
                LogEvent(event_id_REGISTERED_2nd_CRACK, "")
            Case Else
                LogEvent(event_id_REGISTERED_3nxt_CRACK, "")
        End Select
        PB_Curve.Invalidate()
    End Sub

    Private Sub BT_Actions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Actions.Click
        Dim Actions As New frmRecipeActions
        Actions.EditObject = CurrentRecipe
        Actions.ShowDialog()
        Actions.Dispose()
        PB_Curve.Invalidate()
    End Sub
#End Region

#Region "Display"
    Private Sub RecipeChanged()
        Dim State As clsRecipe_by_RoR.STATES = CurrentRecipe.CurrentState
        Dim Stopped As Boolean = (State = clsRecipe_by_RoR.STATES.STOPPED)
        Dim Playing As Boolean = (State = clsRecipe_by_RoR.STATES.PLAY Or State = clsRecipe_by_RoR.STATES.PAUSE)
        CB_Name.Enabled = Stopped
        BT_New.Enabled = Stopped
        BT_Load.Enabled = Stopped
        BT_Save.Enabled = Stopped
        BT_Record.Enabled = Stopped
        BT_Play.Enabled = (Stopped And CurrentRecipe.TotalTime > 0) Or State = clsRecipe_by_RoR.STATES.PAUSE
        BT_Pause.Enabled = (State = clsRecipe_by_RoR.STATES.PLAY)
        BT_Stop.Enabled = Not Stopped
        BT_Rev.Enabled = Playing
        BT_Fwd.Enabled = Playing
        BT_Crack.Enabled = (State = clsRecipe_by_RoR.STATES.PLAY Or State = clsRecipe_by_RoR.STATES.RECORDING)
        ShowTime()
        PB_Curve.Invalidate()
    End Sub

    Private Sub ShowTime()
        LB_Time.Text = CurrentRecipe.CurrentState.ToString & " " & clsRecipe_by_RoR.TypicalTimeSpanString(CurrentRecipe.ElapsedTime) & _
            " / " & clsRecipe_by_RoR.TypicalTimeSpanString(CurrentRecipe.TotalTime)
    End Sub

    Private Sub PB_Curve_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PB_Curve.Paint
        ' Room for the axis labels on the left, the name above, the minutes and the progress bar below.
        Dim Area As New RectangleF(35, 22, PB_Curve.Width - 50, PB_Curve.Height - 55)
        If Area.Width < 10 Or Area.Height < 10 Then Exit Sub
        CurrentRecipe.DrawAxis(e.Graphics, Area)
        CurrentRecipe.DrawCurve(e.Graphics, Area)
    End Sub
#End Region

End Class
