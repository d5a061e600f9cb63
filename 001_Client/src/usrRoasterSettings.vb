' Implements a user control that shows live roaster readings and lets the operator change
' setpoints through remote PLC jobs. SettingsRefresh polls a fixed tag list into the public
' Online_* fields and repaints labels and bars. The up/down buttons edit those same fields for the
' parameter chosen with SelectParameter. SendDelayTimer clamps the edited fields and writes them
' back, then ResponseTimer releases the buttons. While either timer runs, polled values are not
' copied in, so local edits are not overwritten. A second timer polls the alarm and status tags
' listed in the database and rotates through the active alarm texts.
Imports LogServices.RealtimeData

Public Class usrRoasterSettings
    ''' <summary>
    ''' Holds one PLC tag number, its description and the last boolean read for it; used for both
    ''' the alarm list and the status list.
    ''' </summary>
    Private Class clsErrors
        Public mpt_tag_id As Integer
        Public actual_value As Boolean
        Public error_desc As String

        Public Sub New(mpt As Integer, desc As String)
            Me.mpt_tag_id = mpt
            Me.error_desc = desc
        End Sub
    End Class

    Public OpcResource As String
    Public Device_is_Online As Boolean
    ''' <summary>
    ''' The order of these members matters, because their values index FunctionButtons and
    ''' FunctionLabels, which the constructor fills in this same order.
    ''' </summary>
    Public Enum tRoasterParameters
        Temperature
        Power
        Drum
        ExhaustFan
        IntakeValve
        DischargeValve
    End Enum
    ''' <summary>
    ''' Off..Alarm index RoasterStatusList, which is filled in this order. StatusTagCount (4) is the
    ''' expected list length and is checked before the status is interpreted.
    ''' </summary>
    Public Enum tRoasterStatus
        Off
        Roasting
        CoolingDown
        Alarm
        StatusTagCount
    End Enum

    ''' <summary>
    ''' Each event carries the signed step, negative for a decrement, and is raised before the local
    ''' setpoint field changes.
    ''' </summary>
    Public Event SP_Temperature_Change(Stepsize As Integer)
    Public Event SP_Power_Change(Stepsize As Integer)
    Public Event SP_DrumSpeed_Change(Stepsize As Integer)
    Public Event SP_DrumPressure_Change(Stepsize As Integer)

    ''' <summary>
    ''' These limits are applied only in SendDelayTimer_Tick, just before writing. Between writes
    ''' the edited fields may briefly lie outside them.
    ''' </summary>
    Public Const TEMP_MIN As Integer = 5
    Public Const FAN_MIN As Integer = 0
    Public Const FAN_MAX As Integer = 100
    Public Const DRUM_MIN As Integer = 35
    Public Const DRUM_MAX As Integer = 75
    Public Const POWER_MIN As Integer = 0
    ''' <summary>
    ''' Setting this paints the four setpoint buttons with the same fore and back colour, which
    ''' hides their text until SelectParameter highlights one.
    ''' </summary>
    Public Property EditorBackcolor As Color
        Get
            Return Me.BackColor
        End Get
        Set(value As Color)
            Me.BackColor = value
            Me.BT_Temp_Setp.ForeColor = value
            Me.BT_Temp_Setp.BackColor = value
            Me.BT_Power_Setp.ForeColor = value
            Me.BT_Power_Setp.BackColor = value
            Me.BT_Drum_Setp.ForeColor = value
            Me.BT_Drum_Setp.BackColor = value
            Me.BT_ExhaustFan_Setp.ForeColor = value
            Me.BT_ExhaustFan_Setp.BackColor = value
        End Set
    End Property
    ''' <summary>
    ''' The pop-up forms are created once with the control and reused; the click handlers only
    ''' re-own and show them.
    ''' </summary>
    Private ActualTemp_Large As New frmActualTemp_Large
    Private WithEvents StopWatch As New frmStopWatch
    Private RecipeActionsLive As New frmRecipeActions
    ''' <summary>
    ''' RJ_ReadCurrent polls setpoints and readings, RJ_Set_Temp writes the setpoints, RJ_Set_Valve
    ''' sends the valve commands, and RJ_ReadErrors and RJ_ReadStatus poll the alarm and status
    ''' tags.
    ''' </summary>
    Private RJ_ReadCurrent, RJ_Set_Temp, RJ_Set_Valve, RJ_ReadErrors, RJ_ReadStatus As RemoteJob

    ''' <summary>
    ''' A value of -999 in these fields is treated throughout as "not provided by the roaster". The
    ''' code switches to fallbacks when it appears, for example fan speed instead of drum pressure.
    ''' </summary>
    Public Online_Setp_AirTemp, Online_Setp_FanSpeed, Online_Setp_DrumSpeed, Online_Setp_Power, Online_ManualFanAllowed, Online_Setp_DrumPressure, Online_Act_DrumPressure, Online_Act_FanSpeed As Integer
    Public Online_Setp_MinDrumPressure, Online_Setp_MaxDrumPressure As Integer
    Public Online_Act_Power, Online_Act_GasPressure, Online_Act_AirTemperature, Online_Act_BeanTemperature, Online_TimeRemaining As Integer
    Public Online_Disch_Is_Open, Online_Disch_Is_Closed, Online_Intake_Is_Open, Online_Intake_Is_Closed As Boolean
    Public ShowPressureFeedbackBar, ShowPowerFeedbackBar As Boolean
    Public Online_Act_PressureOk As Boolean
    Public OnlineAct_RateOfRise, Online_RoastingHrs_1, Online_SP_MaximumOperatingTemp As Single

    ''' <summary>
    ''' These are parallel lists indexed by tRoasterParameters, so button k and label k belong to
    ''' the same parameter.
    ''' </summary>
    Private FunctionButtons, FunctionLabels As New ArrayList
    Private RoasterErrorList As New ArrayList
    Private RoasterStatusList As New ArrayList
    ''' <summary>
    ''' Position in RoasterErrorList where the next alarm search starts. It is carried across calls
    ''' so that the displayed alarm rotates.
    ''' </summary>
    Private ErrorIndex_Display As Integer
    Private Errors_active As Boolean
    Private Prev_OnlineStatus As Boolean
    ''' <summary>
    ''' The holding flags tell ClickRepeatInterval_Tick which direction to repeat.
    ''' FanSetpointButton_Enable is recomputed on every refresh and gates the exhaust fan button.
    ''' </summary>
    Private Holding_Button_Up, Holding_Button_Down, FanSetpointButton_Enable As Boolean
    Private ErrorMsg_Scrolled As String
    Private CurrentParameter As tRoasterParameters
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        RJ_ReadCurrent = New RemoteJob
        RJ_Set_Temp = New RemoteJob
        RJ_Set_Valve = New RemoteJob
        RJ_ReadErrors = New RemoteJob
        RJ_ReadStatus = New RemoteJob

        ' The five jobs are added to the shared RealtimeClient job list, where StartJob and IsDone
        ' are then used on each of them.
        RealtimeClient.JobList.Add(RJ_ReadCurrent)
        RealtimeClient.JobList.Add(RJ_Set_Temp)
        RealtimeClient.JobList.Add(RJ_Set_Valve)
        RealtimeClient.JobList.Add(RJ_ReadErrors)
        RealtimeClient.JobList.Add(RJ_ReadStatus)
        ' Buttons and labels are added in tRoasterParameters order; SelectParameter and
        ' UpdateLabelValues rely on that index match.
        FunctionButtons.Add(Me.BT_Temp_Setp)
        FunctionLabels.Add(Me.LB_Temp_Setp)
        FunctionButtons.Add(Me.BT_Power_Setp)
        FunctionLabels.Add(Me.LB_Power_Setp)
        FunctionButtons.Add(Me.BT_Drum_Setp)
        FunctionLabels.Add(Me.LB_Drum_Setp)
        FunctionButtons.Add(Me.BT_ExhaustFan_Setp)
        FunctionLabels.Add(Me.LB_ExhaustFan_Setp)
        FunctionButtons.Add(Me.BT_IntakeValve)
        FunctionLabels.Add(Me.LB_IntakeValve)
        FunctionButtons.Add(Me.BT_DischargeValve)
        FunctionLabels.Add(Me.LB_DischargeValve)
        ' The temperature parameter is selected by default, so the up/down buttons act on the air
        ' temperature setpoint first.
        SelectParameter(tRoasterParameters.Temperature)
        InitializeRoasterErrorAndStatusList()
    End Sub
    Private Sub InitializeRoasterErrorAndStatusList()
        ' Without run mode and an open database, both lists stay empty. The status and error
        ' timers then issue no read jobs, and the status text is left unset while online.
        If Not (RunMode And DbConnectionOpen) Then Exit Sub
        RoasterErrorList.Clear()
        ' The rows come back in reader order, and that order fixes the tag order of the error read
        ' job and the JobResults index of each alarm.
        DbCommand1.CommandText = "SELECT mpt_tag_id, event_desc FROM eventdef WHERE event_type=4"
        DbReader1 = DbCommand1.ExecuteReader
        Do While DbReader1.Read
            Dim mpt As Integer = DbReader1.GetInt32(0)
            Dim desc As String = DbReader1.GetString(1)
            RoasterErrorList.Add(New clsErrors(mpt, desc))
        Loop
        DbReader1.Close()
        ' The list order must match tRoasterStatus (Off, Roasting, CoolingDown, Alarm), because
        ' the status display looks entries up by enum value.
        RoasterStatusList.Clear()
        RoasterStatusList.Add(New clsErrors(67, "OFF"))
        RoasterStatusList.Add(New clsErrors(65, "ROAST"))
        RoasterStatusList.Add(New clsErrors(68, "COOLINGDOWN"))
        RoasterStatusList.Add(New clsErrors(69, "ALARM"))
    End Sub
    ''' <summary>
    ''' Flags all five jobs through DisposeRequest. It is called when the control is hidden.
    ''' </summary>
    Public Sub UnregisterFromRealtimeClient()
        RJ_ReadCurrent.DisposeRequest = True
        RJ_Set_Temp.DisposeRequest = True
        RJ_Set_Valve.DisposeRequest = True
        RJ_ReadErrors.DisposeRequest = True
        RJ_ReadStatus.DisposeRequest = True
    End Sub
    Private Sub usrRoasterSettings_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then UnregisterFromRealtimeClient()
    End Sub
    ''' <summary>
    ''' Walks seven Parent levels up and converts the result to usrProcTrendRecipe, so the control
    ''' must sit exactly that deep inside one.
    ''' </summary>
    Private ReadOnly Property Caller_usrProcTrendRecipe As usrProcTrendRecipe
        Get
            Return Me.Parent.Parent.Parent.Parent.Parent.Parent.Parent
        End Get
    End Property
    Private Sub SettingsRefresh_Tick(sender As System.Object, e As System.EventArgs) Handles SettingsRefresh.Tick
        ' The timer is stopped on entry and re-enabled at the end, so the next tick comes a full
        ' interval after this one finishes.
        SettingsRefresh.Enabled = False
        BT_IntakeValve.Visible = ShowIntakeControls
        LB_IntakeValve.Visible = ShowIntakeControls
        BT_DischargeValve.Visible = ShowDischargeControls
        LB_DischargeValve.Visible = ShowDischargeControls

        ' Results are taken only when the previous read has finished and no write is pending or
        ' awaiting its response, so the operator's unsent edits survive the poll.
        If RJ_ReadCurrent.IsDone And Not SendDelayTimer.Enabled And Not ResponseTimer.Enabled And Device_is_Online Then
            ' Each JobResults(k) answers the k-th tag of the array passed to StartJob below. For
            ' example, result 0 is tag 58, the same tag the write job uses for the air temperature
            ' setpoint.
            Online_Setp_AirTemp = RJ_ReadCurrent.JobResults(0)
            Online_Setp_FanSpeed = RJ_ReadCurrent.JobResults(1)
            Online_Setp_DrumSpeed = RJ_ReadCurrent.JobResults(2)
            Online_ManualFanAllowed = RJ_ReadCurrent.JobResults(3)
            Online_Disch_Is_Open = RJ_ReadCurrent.JobResults(4)
            Online_Disch_Is_Closed = RJ_ReadCurrent.JobResults(5)
            Online_Intake_Is_Open = RJ_ReadCurrent.JobResults(6)
            Online_Intake_Is_Closed = RJ_ReadCurrent.JobResults(7)
            Online_Setp_Power = RJ_ReadCurrent.JobResults(8)
            Online_Setp_DrumPressure = RJ_ReadCurrent.JobResults(9)
            Online_Act_DrumPressure = RJ_ReadCurrent.JobResults(10)
            Online_Act_FanSpeed = RJ_ReadCurrent.JobResults(11)
            Online_Act_PressureOk = RJ_ReadCurrent.JobResults(12)
            Online_Setp_MinDrumPressure = RJ_ReadCurrent.JobResults(13)
            Online_Setp_MaxDrumPressure = RJ_ReadCurrent.JobResults(14)
            Online_Act_Power = RJ_ReadCurrent.JobResults(15)
            Online_Act_GasPressure = RJ_ReadCurrent.JobResults(16)
            Online_Act_AirTemperature = RJ_ReadCurrent.JobResults(17)
            Online_Act_BeanTemperature = RJ_ReadCurrent.JobResults(18)
            OnlineAct_RateOfRise = RJ_ReadCurrent.JobResults(19)
            Online_SP_MaximumOperatingTemp = RJ_ReadCurrent.JobResults(20)
            LB_AirAct.Text = Value_C_or_F(Online_Act_AirTemperature, True, False)
            LB_BeanAct.Text = Value_C_or_F(Online_Act_BeanTemperature, True, False)

            ' A rate of rise converts to Fahrenheit by the factor 1.8 alone, with no 32 offset.
            ' For example, 10.0 per minute shows as 18.0.
            Dim val As Single
            If ModeFahrenheit Then
                val = OnlineAct_RateOfRise * 1.8
            Else
                val = OnlineAct_RateOfRise
            End If
            LB_RoRAct.Text = val.ToString("F1")
            ' Plausible roaster values are stored as new defaults. Drum pressure is kept only in
            ' 10..299 and drum speed only in 10..99, so a -999 reading never overwrites them.
            If Online_Setp_DrumPressure <> My.Settings.DefaultDrumPressure Then
                If Online_Setp_DrumPressure >= 10 And Online_Setp_DrumPressure < 300 Then
                    My.Settings.DefaultDrumPressure = Online_Setp_DrumPressure
                    My.Settings.Save()
                End If
            End If
            If Online_Setp_DrumSpeed <> My.Settings.DefaultDrumSpeed Then
                If Online_Setp_DrumSpeed >= 10 And Online_Setp_DrumSpeed < 100 Then
                    My.Settings.DefaultDrumSpeed = Online_Setp_DrumSpeed
                    My.Settings.Save()
                End If
            End If
            ' A maximum temperature in 150..299 becomes T_Max_Setp. That value caps the air
            ' temperature setpoint in SendDelayTimer_Tick and is also saved with SaveSetting.
            If Online_SP_MaximumOperatingTemp <> T_Max_Setp Then
                If Online_SP_MaximumOperatingTemp >= 150 And Online_SP_MaximumOperatingTemp < 300 Then
                    T_Max_Setp = CInt(Online_SP_MaximumOperatingTemp)
                    SaveSetting("MeltavikLogClientV5", "Settings", "T_Max_Setp", T_Max_Setp)
                    My.Settings.Save()
                End If
            End If
            Dim LB_RemainAct_Txt As String
            ' The recipe lookup depends on the parent chain and the current recipe. Any exception
            ' is only logged to the console, and the remaining-time label keeps its old text.
            Try
                Dim RoRrecipe As clsRecipe_by_RoR = Caller_usrProcTrendRecipe.RecipeEditor_by_RoR.CurrentRecipe
                If RoRrecipe.CurrentState = clsRecipe_by_RoR.STATES.RECORDING Then
                    ' While recording, elapsed time is shown. Because the format shows only the
                    ' minutes and seconds fields, 3725 s appears as "02:05".
                    Dim CurrentTime As TimeSpan = TimeSpan.FromSeconds(Convert.ToDouble(Math.Round(RoRrecipe.ElapsedTime)))
                    LB_RemainAct_Txt = CurrentTime.ToString("mm\:ss")
                Else
                    ' Past the total time the difference is negative. The custom format prints no
                    ' sign, so elapsed 130 s with total 100 s shows "00:30" and the caption
                    ' switches to "Extra".
                    Dim RemainingTime As TimeSpan = TimeSpan.FromSeconds(Convert.ToDouble(Math.Round(RoRrecipe.TotalTime - RoRrecipe.ElapsedTime)))
                    LB_RemainAct_Txt = RemainingTime.ToString("mm\:ss")
                    If RoRrecipe.ElapsedTime > RoRrecipe.TotalTime Then
                        Me.Label3.Text = "Extra"
                        Me.Label3.ForeColor = Color.Red
                    Else
                        Me.Label3.Text = "Remain"
                        Me.Label3.ForeColor = Color.Gray
                    End If
                End If
                LB_RemainAct.Text = LB_RemainAct_Txt
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try

            ' The pressure bar is switched on when an actual pressure exists and either exceeds 5
            ' or a pressure setpoint exists. Nothing in this control sets it back to False.
            If Online_Act_DrumPressure <> -999 And (Online_Act_DrumPressure > 5 Or Online_Setp_DrumPressure <> -999) Then
                ShowPressureFeedbackBar = True
            End If
            ' The power bar is hidden only when the roaster reports -999 for actual power.
            ShowPowerFeedbackBar = (Online_Act_Power <> -999)
            ' If either pressure limit is missing, the bar and the setpoint clamp fall back to a
            ' 0..250 range.
            If Online_Setp_MinDrumPressure = -999 Or Online_Setp_MaxDrumPressure = -999 Then
                Online_Setp_MinDrumPressure = 0
                Online_Setp_MaxDrumPressure = 250
            End If
            ' The fan button is usable when manual fan is allowed (any nonzero flag) with a
            ' non-negative fan setpoint, or whenever a drum pressure setpoint exists.
            FanSetpointButton_Enable = ((Online_ManualFanAllowed And (Online_Setp_FanSpeed >= 0)) Or _
                (Online_Setp_DrumPressure <> -999))
            SetEnableStateFanSetpointButton(True)

            ' A drum speed setpoint of 0 or less, including -999, disables drum editing.
            BT_Drum_Setp.Enabled = (Online_Setp_DrumSpeed > 0)
            LB_Drum_Setp.Enabled = (Online_Setp_DrumSpeed > 0)

            LB_DrumPressure1.Visible = Me.ShowPressureFeedbackBar
            LB_DrumPressure2.Visible = Me.ShowPressureFeedbackBar
            BAR_DrumPressure.Visible = Me.ShowPressureFeedbackBar
            ' The value is clamped before it is assigned, because a ProgressBar throws when Value
            ' lies outside Minimum..Maximum. Out-of-range highs turn the bar red, and in-range
            ' values are green or dark red depending on the pressure-ok flag.
            If ShowPressureFeedbackBar Then
                Me.BAR_DrumPressure.Minimum = Me.Online_Setp_MinDrumPressure
                Me.BAR_DrumPressure.Maximum = Me.Online_Setp_MaxDrumPressure
                LB_DrumPressure2.Text = Online_Act_DrumPressure.ToString & " Pa"
                If Online_Act_DrumPressure < Me.BAR_DrumPressure.Minimum Then
                    Me.BAR_DrumPressure.Value = Me.BAR_DrumPressure.Minimum
                ElseIf Online_Act_DrumPressure > Me.BAR_DrumPressure.Maximum Then
                    Me.BAR_DrumPressure.Value = Me.BAR_DrumPressure.Maximum
                    Me.BAR_DrumPressure.ForeColor = Color.Red
                Else
                    Me.BAR_DrumPressure.Value = Online_Act_DrumPressure
                    If Online_Act_PressureOk Then
                        Me.BAR_DrumPressure.ForeColor = Color.DarkGreen
                    Else
                        Me.BAR_DrumPressure.ForeColor = Color.DarkRed
                    End If
                End If
                ' The pressure display is shown as active only while the exhaust fan parameter,
                ' which edits pressure when available, is selected.
                LB_DrumPressure1.Enabled = CurrentParameter = tRoasterParameters.ExhaustFan
                LB_DrumPressure2.Enabled = CurrentParameter = tRoasterParameters.ExhaustFan
                BAR_DrumPressure.Enabled = CurrentParameter = tRoasterParameters.ExhaustFan
            End If

            BAR_ActPower.Visible = Me.ShowPowerFeedbackBar
            LB_ActPower1.Visible = Me.ShowPowerFeedbackBar
            LB_ActPower2.Visible = Me.ShowPowerFeedbackBar
            ' This uses the same clamping as the pressure bar. Values above Maximum are pinned
            ' there and shown red, and values below Minimum are pinned to Minimum.
            If Online_Act_Power < Me.BAR_ActPower.Minimum Then
                Me.BAR_ActPower.Value = Me.BAR_ActPower.Minimum
            ElseIf Online_Act_Power > Me.BAR_ActPower.Maximum Then
                Me.BAR_ActPower.Value = Me.BAR_ActPower.Maximum
                Me.BAR_ActPower.ForeColor = Color.Red
            Else
                Me.BAR_ActPower.Value = Online_Act_Power
                Me.BAR_ActPower.ForeColor = Color.OrangeRed
            End If
            LB_ActPower2.Text = Online_Act_Power.ToString & " %"
            UpdateLabelValues()

            If ActualTemp_Large.Visible Then
                ActualTemp_Large.tSet = Value_C_or_F(Online_Setp_AirTemp, True, False)
                ActualTemp_Large.tAirAct = Value_C_or_F(Online_Act_AirTemperature, True, False)
                ActualTemp_Large.tBeanAct = Value_C_or_F(Online_Act_BeanTemperature, True, False)
                ActualTemp_Large.tTimeRemain = Me.LB_RemainAct.Text
                ActualTemp_Large.tBeanRoR = Me.LB_RoRAct.Text
                ActualTemp_Large.PictureBox1.Refresh()
            End If
        End If
        ' A new read is started on every tick, even if the previous results were skipped. The tag
        ' order here defines the JobResults indexes used above.
        RJ_ReadCurrent.StartJob(JobTypeNr.Source2_ReadPlcValues, Me.OpcResource, _
                                New String() {58,  63,  62,  11,  5,  4,  10,  9,  64,  61,  6,    8,    17,    70,   71,  72,   80,  1,  2, 78,   85}, Nothing)
                                'SP - AIRTEMPERATURE
        SettingsRefresh.Enabled = True
    End Sub
    ''' <summary>
    ''' Runs on the ErrorRefresh timer and handles online changes, alarm flags and the status
    ''' banner. Each read started here is consumed on a later tick once IsDone is true.
    ''' </summary>
    Private Sub StatusAndErrorRefresh_Tick(sender As System.Object, e As System.EventArgs) Handles ErrorRefresh.Tick
        Dim n_errors As Integer = RoasterErrorList.Count
        Dim Errors_were_active As Boolean = Errors_active
        ' The buttons and labels are refreshed only when the online state flips, rather than on
        ' every tick.
        If Device_is_Online <> Prev_OnlineStatus Then
            SetEnableStateFunctionButtons(Device_is_Online)
            UpdateLabelValues()
        End If
        Prev_OnlineStatus = Device_is_Online
        If Device_is_Online Then
            If RJ_ReadErrors.IsDone Then
                Errors_active = False
                For idx As Integer = 0 To (n_errors - 1)
                    ' A tag counts as active when its text contains "true" or starts with "1", so
                    ' both "True" and "1" read as set.
                    If RJ_ReadErrors.JobResults(idx).ToLower.Contains("true") Or RJ_ReadErrors.JobResults(idx).ToLower.StartsWith("1") Then
                        CType(RoasterErrorList.Item(idx), clsErrors).actual_value = True
                        Errors_active = True
                    Else
                        CType(RoasterErrorList.Item(idx), clsErrors).actual_value = False
                    End If
                Next
            End If
            ' When alarms appear or all clear, the rotating alarm text is updated at once instead
            ' of waiting for ErrorScroll_Next.
            If (Errors_active And Not Errors_were_active) Or (Not Errors_active And Errors_were_active) Then
                ScrollActiveAlarms()
            End If

            ' The tag numbers are rebuilt from RoasterErrorList each tick, keeping result index
            ' idx tied to list item idx.
            If n_errors > 0 Then
                Dim ErrorList(n_errors - 1) As String
                For idx As Integer = 0 To (n_errors - 1)
                    ErrorList(idx) = CType(RoasterErrorList.Item(idx), clsErrors).mpt_tag_id
                Next
                RJ_ReadErrors.StartJob(JobTypeNr.Source2_ReadPlcValues, Me.OpcResource, ErrorList, Nothing)
            End If
            If RJ_ReadStatus.IsDone Then
                For idx As Integer = 0 To (RoasterStatusList.Count - 1)
                    If RJ_ReadStatus.JobResults(idx).ToLower.Contains("true") Or RJ_ReadStatus.JobResults(idx).ToLower.StartsWith("1") Then
                        CType(RoasterStatusList.Item(idx), clsErrors).actual_value = True
                    Else
                        CType(RoasterStatusList.Item(idx), clsErrors).actual_value = False
                    End If
                Next
                ' The status is interpreted only when all four status tags are listed. Alarm wins
                ' over Roasting, then Cooling down, then Off, and no set flag gives an empty text.
                If RoasterStatusList.Count = tRoasterStatus.StatusTagCount Then
                    If CType(RoasterStatusList.Item(tRoasterStatus.Alarm), clsErrors).actual_value Then
                        TB_Status.Text = "Alarm: " & Me.ErrorMsg_Scrolled
                        TB_Status.BackColor = Color.Red
                    ElseIf CType(RoasterStatusList.Item(tRoasterStatus.Roasting), clsErrors).actual_value Then
                        TB_Status.Text = "Roasting"
                        TB_Status.BackColor = Color.Green
                    ElseIf CType(RoasterStatusList.Item(tRoasterStatus.CoolingDown), clsErrors).actual_value Then
                        TB_Status.Text = "Cooling down"
                        TB_Status.BackColor = Color.DarkBlue
                    ElseIf CType(RoasterStatusList.Item(tRoasterStatus.Off), clsErrors).actual_value Then
                        TB_Status.Text = "Off"
                        TB_Status.BackColor = Color.Gray
                    Else
                        TB_Status.Text = ""
                    End If
                End If
            End If
            If RoasterStatusList.Count > 0 Then
                Dim StatusList(RoasterStatusList.Count - 1) As String
                For idx As Integer = 0 To (RoasterStatusList.Count - 1)
                    StatusList(idx) = CType(RoasterStatusList.Item(idx), clsErrors).mpt_tag_id
                Next
                RJ_ReadStatus.StartJob(JobTypeNr.Source2_ReadPlcValues, Me.OpcResource, StatusList, Nothing)
            End If
        Else
            ' While offline the banner shows a fixed alarm text, and no error or status reads are
            ' started.
            TB_Status.Text = "Alarm: Roaster offline"
            TB_Status.BackColor = Color.Red
        End If
        ' An empty status text hides the banner.
        TB_Status.Visible = (TB_Status.Text.Length > 0)
    End Sub
    ''' <summary>
    ''' When offline every value reads "?". When online the exhaust fan label shows the pressure
    ''' setpoint in Pa if one exists and the fan setting otherwise.
    ''' </summary>
    Private Sub UpdateLabelValues()
        If Device_is_Online Then
            LB_Temp_Setp.Text = Value_C_or_F(Online_Setp_AirTemp, True, False)
            LB_Power_Setp.Text = TranslatePower(Online_Setp_Power, PwrResolution_By_Version(), True)
            LB_Drum_Setp.Text = Online_Setp_DrumSpeed & " Hz"

            If Online_Setp_DrumPressure <> -999 Then
                LB_ExhaustFan_Setp.Text = Online_Setp_DrumPressure & " Pa"
            Else
                LB_ExhaustFan_Setp.Text = TranslateFan(Me.Online_Setp_FanSpeed, True)
            End If

            ' A valve shows "Open" or "Closed" only when exactly one of its two feedback flags is
            ' set. Both set, or neither set, gives "n.a.".
            If Online_Disch_Is_Open And Not Online_Disch_Is_Closed Then
                LB_DischargeValve.Text = "Open"
            ElseIf Online_Disch_Is_Closed And Not Online_Disch_Is_Open Then
                LB_DischargeValve.Text = "Closed"
            Else
                LB_DischargeValve.Text = "n.a."
            End If
            If Online_Intake_Is_Open And Not Online_Intake_Is_Closed Then
                LB_IntakeValve.Text = "Open"
            ElseIf Online_Intake_Is_Closed And Not Online_Intake_Is_Open Then
                LB_IntakeValve.Text = "Closed"
            Else
                LB_IntakeValve.Text = "n.a."
            End If
            ' The edit box mirrors the label of the selected parameter, found by enum index in
            ' FunctionLabels.
            TB_Edit.Text = CType(FunctionLabels.Item(CurrentParameter), System.Windows.Forms.Label).Text
        Else
            LB_Temp_Setp.Text = "?"
            LB_Power_Setp.Text = "?"
            LB_Drum_Setp.Text = "?"
            LB_ExhaustFan_Setp.Text = "?"
            LB_DischargeValve.Text = "?"
            LB_IntakeValve.Text = "?"
            TB_Edit.Text = "?"
        End If
    End Sub
    ''' <summary>
    ''' All buttons are first painted in the editor colour with grey labels. Then only the chosen
    ''' one is highlighted, and CurrentParameter is set so later up/down presses act on it.
    ''' </summary>
    Private Sub SelectParameter(RP As tRoasterParameters)
        For Each o As Button In FunctionButtons
            o.ForeColor = EditorBackcolor
            o.BackColor = EditorBackcolor
        Next o
        For Each o As Label In FunctionLabels
            o.ForeColor = Color.Gray
        Next
        CType(FunctionButtons.Item(RP), Button).BackColor = Color.White
        CType(FunctionButtons.Item(RP), Button).ForeColor = Color.Black
        CType(FunctionLabels.Item(RP), Label).ForeColor = Color.Black
        CurrentParameter = RP
    End Sub
    Private Sub BT_Temp_Setp_Click(sender As System.Object, e As System.EventArgs) Handles BT_Temp_Setp.Click
        SelectParameter(tRoasterParameters.Temperature)
    End Sub
    Private Sub BT_Power_Setp_Click(sender As System.Object, e As System.EventArgs) Handles BT_Power_Setp.Click
        SelectParameter(tRoasterParameters.Power)
    End Sub
    Private Sub BT_Drum_Setp_Click(sender As System.Object, e As System.EventArgs) Handles BT_Drum_Setp.Click
        SelectParameter(tRoasterParameters.Drum)
    End Sub
    Private Sub BT_ExhaustFan_Click(sender As System.Object, e As System.EventArgs) Handles BT_ExhaustFan_Setp.Click
        SelectParameter(tRoasterParameters.ExhaustFan)
    End Sub
    Private Sub BT_IntakeValve_Click(sender As System.Object, e As System.EventArgs) Handles BT_IntakeValve.Click
        SelectParameter(tRoasterParameters.IntakeValve)
    End Sub
    Private Sub BT_DischargeValve_Click(sender As System.Object, e As System.EventArgs) Handles BT_DischargeValve.Click
        SelectParameter(tRoasterParameters.DischargeValve)
    End Sub
    ''' <summary>
    ''' Each edit restarts the delay, so a burst of presses results in one write once the presses
    ''' stop. The parameter buttons stay disabled until ResponseTimer releases them.
    ''' </summary>
    Private Sub ReStartSendDelayTimer()
        If Device_is_Online Then
            SendDelayTimer.Enabled = False
            SendDelayTimer.Enabled = True
            SetEnableStateFunctionButtons(False)
        End If
    End Sub
    ''' <summary>
    ''' All five setpoints are always written together, after being clamped to their limits. The
    ''' maximum power limit comes from MaxPwr_By_Version and the air temperature cap from
    ''' T_Max_Setp.
    ''' </summary>
    Private Sub SendDelayTimer_Tick(sender As System.Object, e As System.EventArgs) Handles SendDelayTimer.Tick
        SendDelayTimer.Enabled = False
        Dim ParamList(4) As String, ValueList(4) As String

        If Me.Online_Setp_AirTemp < TEMP_MIN Then
            Me.Online_Setp_AirTemp = TEMP_MIN
        End If
        If Me.Online_Setp_AirTemp > T_Max_Setp Then
            Me.Online_Setp_AirTemp = T_Max_Setp
        End If
        If Me.Online_Setp_FanSpeed < FAN_MIN Then
            Me.Online_Setp_FanSpeed = FAN_MIN
        End If
        If Me.Online_Setp_FanSpeed > FAN_MAX Then
            Me.Online_Setp_FanSpeed = FAN_MAX
        End If
        If Me.Online_Setp_DrumSpeed < DRUM_MIN Then
            Me.Online_Setp_DrumSpeed = DRUM_MIN
        End If
        If Me.Online_Setp_DrumSpeed > DRUM_MAX Then
            Me.Online_Setp_DrumSpeed = DRUM_MAX
        End If
        If Me.Online_Setp_Power < POWER_MIN Then
            Me.Online_Setp_Power = POWER_MIN
        End If
        If Me.Online_Setp_Power > MaxPwr_By_Version() Then
            Me.Online_Setp_Power = MaxPwr_By_Version()
        End If
        ' The lower pressure clamp skips the -999 value, so the missing-setpoint marker is not
        ' raised to the minimum.
        If Me.Online_Setp_DrumPressure <> -999 And Me.Online_Setp_DrumPressure < Me.Online_Setp_MinDrumPressure Then
            Me.Online_Setp_DrumPressure = Me.Online_Setp_MinDrumPressure
        End If
        If Me.Online_Setp_DrumPressure > Me.Online_Setp_MaxDrumPressure Then
            Me.Online_Setp_DrumPressure = Me.Online_Setp_MaxDrumPressure
        End If

        ' These tag numbers are the same ones read at result positions 0, 1, 2, 8 and 9 of the
        ' poll, so a written value is read back into the same field.
        ParamList(0) = 58
        ValueList(0) = Me.Online_Setp_AirTemp
        ParamList(1) = 63
        ValueList(1) = Me.Online_Setp_FanSpeed
        ParamList(2) = 62
        ValueList(2) = Me.Online_Setp_DrumSpeed
        ParamList(3) = 64
        ValueList(3) = Me.Online_Setp_Power
        ParamList(4) = 61
        ValueList(4) = Me.Online_Setp_DrumPressure
        RJ_Set_Temp.StartJob(JobTypeNr.Source3_WritePlcValues, Me.OpcResource, ParamList, ValueList)
        ' Restarting ResponseTimer gives the roaster time to answer before polling resumes copying
        ' values and the buttons are re-enabled.
        ResponseTimer.Enabled = False
        ResponseTimer.Enabled = True
    End Sub
    Private Sub ResponseTimer_Tick(sender As System.Object, e As System.EventArgs) Handles ResponseTimer.Tick
        ResponseTimer.Enabled = False
        SetEnableStateFunctionButtons(True)
    End Sub
    ''' <summary>
    ''' The exhaust fan button is handled apart from the others, because it also needs
    ''' FanSetpointButton_Enable.
    ''' </summary>
    Private Sub SetEnableStateFunctionButtons(NewState As Boolean)
        For Each o As Button In Me.FunctionButtons
            o.Enabled = NewState
        Next
        For Each o As Label In Me.FunctionLabels
            o.Enabled = NewState
        Next
        SetEnableStateFanSetpointButton(NewState)
    End Sub
    Private Sub SetEnableStateFanSetpointButton(NewState As Boolean)
        BT_ExhaustFan_Setp.Enabled = (Me.FanSetpointButton_Enable And NewState)
        LB_ExhaustFan_Setp.Enabled = (Me.FanSetpointButton_Enable And NewState)
    End Sub
    ''' <summary>
    ''' The step is 1 for a single press and 5 while a button is held. It changes the local field of
    ''' the selected parameter, except for the valves, which are commanded directly.
    ''' </summary>
    Private Sub IncrementValue(Optional ByVal StepSize As Integer = 1)
        Select Case CurrentParameter
            Case tRoasterParameters.Temperature
                RaiseEvent SP_Temperature_Change(StepSize)
                Me.Online_Setp_AirTemp += StepSize
            Case tRoasterParameters.Power
                RaiseEvent SP_Power_Change(StepSize)
                Select Case PwrResolution_By_Version()
                    Case PowerResolution.tStepSize_1_Perc   'Step size of 1
                        ' In 1% mode the guard checks the value before adding, so a held step of 5
                        ' from 98 can reach 103. SendDelayTimer_Tick then clamps it to the version
                        ' maximum.
                        If Online_Setp_Power < 101 Then Online_Setp_Power += StepSize
                    Case PowerResolution.tStepSize_10_Perc   'Step size of 1 (but in combination with Timing!)
                        ' In 10% mode the step is always 1, whatever StepSize is, up to the level
                        ' 11.
                        If Online_Setp_Power < 11 Then Online_Setp_Power += 1
                    Case PowerResolution.tStepSize_33_Perc     'Power levels 0 -> 0%, 1 -> 10%, 4 -> 40%, 7 -> 70% and 11 -> 100%. No intermediate steps allowed (for compatibilty with Roaster Fuzzy Logic)"
                        ' In this mode the power moves along the ladder 0, 1, 4, 7, 11. A value
                        ' off the ladder, such as 2, climbs by 1 until it reaches 4.
                        Select Case Online_Setp_Power
                            Case 0
                                Online_Setp_Power = 1
                            Case 1
                                Online_Setp_Power = 4
                            Case 4
                                Online_Setp_Power = 7
                            Case 7
                                Online_Setp_Power = 11
                            Case 11
                                'Do Nothing.
                            Case Else
                                Online_Setp_Power += 1
                        End Select
                End Select
            Case tRoasterParameters.Drum
                RaiseEvent SP_DrumSpeed_Change(StepSize)
                Me.Online_Setp_DrumSpeed += StepSize
            Case tRoasterParameters.ExhaustFan
                RaiseEvent SP_DrumPressure_Change(StepSize)
                ' When a pressure setpoint exists, the exhaust fan parameter edits pressure, and
                ' otherwise it edits fan speed, matching what UpdateLabelValues displays.
                If Me.Online_Setp_DrumPressure <> -999 Then
                    Me.Online_Setp_DrumPressure += StepSize
                Else
                    Me.Online_Setp_FanSpeed += StepSize
                End If
            Case tRoasterParameters.DischargeValve
                ' Valve commands are sent immediately as a single "1" to one tag. Up and down use
                ' different tags for each valve.
                Dim ParamList() As String = {20}
                Dim ValueList() As String = {"1"}
                RJ_Set_Valve.StartJob(JobTypeNr.Source3_WritePlcValues, Me.OpcResource, ParamList, ValueList)
            Case tRoasterParameters.IntakeValve
                Dim ParamList() As String = {22}
                Dim ValueList() As String = {"1"}
                RJ_Set_Valve.StartJob(JobTypeNr.Source3_WritePlcValues, Me.OpcResource, ParamList, ValueList)
        End Select
        UpdateLabelValues()
        ' The delayed write is also restarted after a valve command, so the current setpoints are
        ' sent as well.
        ReStartSendDelayTimer()
    End Sub
    ''' <summary>
    ''' This mirrors IncrementValue. The events carry the negative step, and the 33% ladder walks
    ''' back 11, 7, 4, 1, 0.
    ''' </summary>
    Private Sub DecrementValue(Optional ByVal StepSize As Integer = 1)
        Select Case CurrentParameter
            Case tRoasterParameters.Temperature
                RaiseEvent SP_Temperature_Change(-StepSize)
                Me.Online_Setp_AirTemp -= StepSize
            Case tRoasterParameters.Power
                RaiseEvent SP_Power_Change(-StepSize)
                Select Case PwrResolution_By_Version()
                    Case PowerResolution.tStepSize_1_Perc   'Step size of 1
                        ' In 1% mode the guard is checked before subtracting, so a held step of 5
                        ' from 3 gives -2. This is clamped to POWER_MIN before the write.
                        If Online_Setp_Power > 0 Then Online_Setp_Power -= StepSize
                    Case PowerResolution.tStepSize_10_Perc   'Step size of 1 (but in combination with Timing!)
                        If Online_Setp_Power > 0 Then Online_Setp_Power -= 1
                    Case PowerResolution.tStepSize_33_Perc     'Power levels 0 -> 0%, 1 -> 10%, 4 -> 40%, 7 -> 70% and 11 -> 100%. No intermediate steps allowed (for compatibilty with Roaster Fuzzy Logic)"
                        Select Case Online_Setp_Power
                            Case 11
                                Online_Setp_Power = 7
                            Case 7
                                Online_Setp_Power = 4
                            Case 4
                                Online_Setp_Power = 1
                            Case 1
                                Online_Setp_Power = 0
                            Case 0
                                'Do Nothing.
                            Case Else
                                Online_Setp_Power -= 1
                        End Select
                End Select
            Case tRoasterParameters.Drum
                RaiseEvent SP_DrumSpeed_Change(-StepSize)
                Me.Online_Setp_DrumSpeed -= StepSize
            Case tRoasterParameters.ExhaustFan
                RaiseEvent SP_DrumPressure_Change(-StepSize)
                If Me.Online_Setp_DrumPressure <> -999 Then
                    Me.Online_Setp_DrumPressure -= StepSize
                Else
                    Me.Online_Setp_FanSpeed -= StepSize
                End If
            Case tRoasterParameters.DischargeValve
                Dim ParamList() As String = {19}
                Dim ValueList() As String = {"1"}
                RJ_Set_Valve.StartJob(JobTypeNr.Source3_WritePlcValues, Me.OpcResource, ParamList, ValueList)
            Case tRoasterParameters.IntakeValve
                Dim ParamList() As String = {21}
                Dim ValueList() As String = {"1"}
                RJ_Set_Valve.StartJob(JobTypeNr.Source3_WritePlcValues, Me.OpcResource, ParamList, ValueList)
        End Select
        UpdateLabelValues()
        ReStartSendDelayTimer()
    End Sub
    ''' <summary>
    ''' Each tick advances the alarm text to the next active alarm, so several alarms take turns in
    ''' the banner.
    ''' </summary>
    Private Sub ErrorScroll_Next_Tick(sender As System.Object, e As System.EventArgs) Handles ErrorScroll_Next.Tick
        If Device_is_Online Then ScrollActiveAlarms()
    End Sub
    Private Sub ScrollActiveAlarms() 'This method sets "ErrorMsg_Scrolled" to the First known active Roaster Alarm, 
        'which is available through "RoasterErrorList" array. 
        'The search will start with the "ErrorIndex_Display"-th Alarm in the array, (NOT (and possibly WITHOUT!) the first one!).
        'WHY?
        'Because it is to be expected that usually one or two of the same kind of Alarms will occur in a consecutive series of Alarms. 
        'To prevent from that certain Alarm occupying the Status-Alarm Display permanently, Here I choose not to start finding the first alarm in list again
        'on behalf of the array size, but let the displayed alarm just Shift:
        'subsequent calls will show subsequent alarms in list (beginning with the last shown one), rather then rewind to the very first one in list.
        'The ShiftSpeed of this Status-Alarm Display is dependent of the Rate of this Tickevent. Recommended value is not to be less then 1000 ms.
        Dim errors As Integer = RoasterErrorList.Count
        Dim ItemIsFound As Boolean = False
        ' y counts the entries visited, limiting the search to one full pass through the list.
        ' With no active alarms the text stays empty.
        Dim y As Integer = 0
        ItemIsFound = False
        ErrorMsg_Scrolled = ""
        Do While y < errors And Not ItemIsFound
            If CType(RoasterErrorList.Item(ErrorIndex_Display), clsErrors).actual_value Then
                ErrorMsg_Scrolled = CType(RoasterErrorList.Item(ErrorIndex_Display), clsErrors).error_desc
                ItemIsFound = True
            End If
            ' The index advances even after a hit, so the next call starts after the alarm just
            ' shown. For example, with 5 entries active at 1 and 3 and the index at 0, successive
            ' calls show 1, then 3, then 1.
            ErrorIndex_Display += 1
            If ErrorIndex_Display >= errors Then ErrorIndex_Display = 0
            y += 1
        Loop
        ' Restarting the timer gives the newly chosen alarm a full interval on screen before the
        ' next rotation.
        ErrorScroll_Next.Stop()
        ErrorScroll_Next.Start()
    End Sub
    ''' <summary>
    ''' Releasing or leaving either button stops both repeat timers, so a held press never keeps
    ''' stepping after the pointer has gone.
    ''' </summary>
    Private Sub ValueButtonRelease()
        ClickAndHold.Enabled = False
        ClickRepeatInterval.Enabled = False
        Holding_Button_Up = False
        Holding_Button_Down = False
    End Sub
    ''' <summary>
    ''' A press steps once by 1 immediately. If the button is still held when ClickAndHold fires,
    ''' repeating with step 5 begins.
    ''' </summary>
    Private Sub BT_ValueUp_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles BT_ValueUp.MouseDown
        IncrementValue()
        ClickAndHold.Enabled = True
        Holding_Button_Up = True
    End Sub
    Private Sub BT_ValueUp_MouseLeave(sender As Object, e As System.EventArgs) Handles BT_ValueUp.MouseLeave
        ValueButtonRelease()
    End Sub
    Private Sub BT_ValueUp_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles BT_ValueUp.MouseUp
        ValueButtonRelease()
    End Sub
    Private Sub BT_ValueDown_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles BT_ValueDown.MouseDown
        DecrementValue()
        ClickAndHold.Enabled = True
        Holding_Button_Down = True
    End Sub
    Private Sub BT_ValueDown_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles BT_ValueDown.MouseUp
        ValueButtonRelease()
    End Sub
    Private Sub BT_ValueDown_MouseLeave(sender As Object, e As System.EventArgs) Handles BT_ValueDown.MouseLeave
        ValueButtonRelease()
    End Sub
    ''' <summary>
    ''' The hold delay fires once: it does one repeat step at once and hands over to
    ''' ClickRepeatInterval.
    ''' </summary>
    Private Sub ClickAndHold_Tick(sender As System.Object, e As System.EventArgs) Handles ClickAndHold.Tick
        ClickAndHold.Enabled = False
        ClickRepeatInterval_Tick(sender, e)
        ClickRepeatInterval.Enabled = True
    End Sub
    Private Sub ClickRepeatInterval_Tick(sender As System.Object, e As System.EventArgs) Handles ClickRepeatInterval.Tick
        If Holding_Button_Up Then
            IncrementValue(5)
        ElseIf Holding_Button_Down Then
            DecrementValue(5)
        End If
        ' Toggling Enabled restarts the interval count, so the next repeat is measured from this
        ' step.
        ClickRepeatInterval.Enabled = False
        ClickRepeatInterval.Enabled = True
    End Sub

    ''' <summary>
    ''' The stopwatch form is owned by the hosting form, so it stays tied to that window.
    ''' </summary>
    Private Sub PictureBox5_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox5.Click
        Me.StopWatch.Owner = Me.ParentForm
        Me.StopWatch.Visible = True
    End Sub

    Private Sub PictureBox6_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox6.Click
        Me.ActualTemp_Large.Owner = Me.ParentForm
        Me.ActualTemp_Large.Visible = True
    End Sub

    Private Sub PictureBox7_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox7.Click
        Me.RecipeActionsLive.Owner = Me.ParentForm
        ' The live recipe actions form edits the current recipe of the enclosing
        ' usrProcTrendRecipe, reached through the parent chain.
        Me.RecipeActionsLive.EditObject = Caller_usrProcTrendRecipe.RecipeEditor_by_RoR.CurrentRecipe
        Me.RecipeActionsLive.Visible = True
    End Sub
End Class
