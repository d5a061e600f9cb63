' Holds a roast recipe as a list of one-second samples of setpoints and measurements, plus marker
' points and recipe actions triggered by time or temperature, and runs it through a small state
' machine. A caller sets CurrentState and then calls TmrTick_1s once per second. While recording,
' each tick appends a sample and turns changes in the roaster command into actions. While playing,
' each tick advances the play position, fires due actions and markers, and raises SetpointChange
' with the sample at that position. Turning point, crack count and developing time persist across
' ticks until recording or a fresh play resets them. SaveRecipe and LoadRecipe share one text
' format of nine-field records, and the drawing methods paint axes, curves, markers and a progress
' bar onto a supplied Graphics surface.
Imports System.Drawing.Drawing2D

Public Class clsRecipe_by_RoR
    '
    ' Class to hold all info about a recipe based on the RoR-based approach
    '
    Private Const DEFAULT_NAME As String = "NoName"
    ''' <summary>
    ''' SaveRecipe appends this extension to RecipeName to build the file name inside the default
    ''' folder.
    ''' </summary>
    Public Const DEFAULT_EXTENSION As String = ".RC5"

    ''' <summary>
    ''' Every record in the recipe file is this many fields, each written on its own line, whether
    ''' it is a sample, a marker or an action. SaveRecipe and LoadRecipe both size their field
    ''' arrays from it.
    ''' </summary>
    Private Const NUMBER_OF_FIELDS_IN_RC_FILE As Integer = 9
    ''' <summary>
    ''' A turning point is accepted only after more than this many ticks of the current play or
    ''' recording, so a positive rate of rise in the first 20 seconds is ignored.
    ''' </summary>
    Private Const BLOCK_TIME_TP As Integer = 20

    ''' <summary>
    ''' Folder that SaveRecipe writes into. LoadRecipe ignores it and takes a full file name
    ''' instead.
    ''' </summary>
    Private m_DefaultPath As String
    ''' <summary>
    ''' Negative codes stored in field 1 of a file record. They mark the record as a marker point or
    ''' a recipe action. A sample record carries its air setpoint in that field instead.
    ''' </summary>
    Enum EVENT_IDENTIFIERS
        IDENTIFIER_LEGACY_BUZZER = -1
        IDENTIFIER_TP = -10
        IDENTIFIER_CR1 = -11
        IDENTIFIER_CR2 = -12
        IDENTIFIER_CR3 = -13
        IDENTIFIER_RECIPE_ACTION = -20
    End Enum
    Public Enum STATES
        STOPPED = 0
        PLAY = 1
        PAUSE = 2
        RECORDING = 3
    End Enum

    ''' <summary>
    ''' DrawCurve checks the air, power, drum speed and fan or pressure flags to skip drawing those
    ''' curves.
    ''' </summary>
    Public Pen_AirSetp_Visible As Boolean = True
    Public Pen_PowerSetp_Visible As Boolean = True
    Public Pen_DrumPressureSetp_Visible As Boolean = False
    Public Pen_DrumSpeedSetp_Visible As Boolean = False
    Public Pen_RoRSetp_Visible As Boolean = False

    ''' <summary>
    ''' DrawCurve widens the pen of a selected curve by 2 pixels.
    ''' </summary>
    Public Pen_AirSetp_Selected As Boolean = False
    Public Pen_PowerSetp_Selected As Boolean = False
    Public Pen_DrumPressureSetp_Selected As Boolean = False
    Public Pen_DrumSpeedSetp_Selected As Boolean = False
    Public Pen_RoRSetp_Selected As Boolean = False

    ''' <summary>
    ''' One sample per second of the recipe. Its position in RecipeLines is its time in seconds and
    ''' the play position used to look it up.
    ''' </summary>
    Public Class clsRecipeLine
        Public Index As Single
        Public AirTempSetp As Single
        Public FanSpeed_or_DrumPressure As Single
        Public DrumSpeed As Single
        Public PowerSetp As Single
        Public RoasterCommand As Single

        Public AirTempAct As Single
        Public BeanTempAct As Single
        Public RateOfRiseAct As Single
        Public ImagePosition As Rectangle

        ''' <summary>
        ''' Copies every field, ImagePosition included. Rectangle is a structure, so the copy is
        ''' independent of the source.
        ''' </summary>
        Public Sub DuplicateValues(ByVal RL_Source As clsRecipeLine)
            Index = RL_Source.Index
            AirTempSetp = RL_Source.AirTempSetp
            FanSpeed_or_DrumPressure = RL_Source.FanSpeed_or_DrumPressure
            DrumSpeed = RL_Source.DrumSpeed
            PowerSetp = RL_Source.PowerSetp
            RoasterCommand = RL_Source.RoasterCommand

            AirTempAct = RL_Source.AirTempAct
            BeanTempAct = RL_Source.BeanTempAct
            RateOfRiseAct = RL_Source.RateOfRiseAct
            ImagePosition = RL_Source.ImagePosition
        End Sub
    End Class

    ''' <summary>
    ''' A marker at a sample position. BuzzerFired keeps it from firing more than once per run,
    ''' until PrepareForNextStart clears the flag again.
    ''' </summary>
    Public Class clsBuzzerPoint
        Public BuzzerFired As Boolean
        Public Position As Integer
        Public Identifier As EVENT_IDENTIFIERS = EVENT_IDENTIFIERS.IDENTIFIER_LEGACY_BUZZER
        Public ImagePosition As Rectangle
    End Class

    ''' <summary>
    ''' A step to perform during play. It is triggered once per run when the play time, or a
    ''' measured temperature, reaches TriggerParameter.
    ''' </summary>
    Public Class clsRecipeAction
        Public TriggerType As tTRIGGERTYPE
        Enum tTRIGGERTYPE
            Time = 1
            BeanTemperature = 2
            AirTemperature = 3
        End Enum
        ''' <summary>
        ''' Seconds of play time for a Time trigger, a temperature for the two temperature triggers.
        ''' </summary>
        Public TriggerParameter As Single
        Public ActionType As GlobalsCommon.tRoasterCommands
        ''' <summary>
        ''' Seconds until a matching stop command is scheduled. Zero or less means no stop is
        ''' scheduled, and the list view shows "inf.".
        ''' </summary>
        Public ActionDuration As Single
        Public ActionParameter As Single

        Public Busy As Boolean
        ''' <summary>
        ''' Set when the action has been raised. PrepareForNextStart clears it for the next run.
        ''' </summary>
        Public Executed As Boolean

        ''' <summary>
        ''' Builds four columns: trigger type name, trigger value, action description, and duration.
        ''' Tag holds the action itself, so a selected row leads back to its object.
        ''' </summary>
        Public Function AsListviewItem() As ListViewItem
            '
            ' Returns the clsRecipeAction as filled ListboxItem
            '
            Dim AsString As String
            Dim RLV As New ListViewItem

            RLV.Tag = Me
            RLV.Text = TriggerType.ToString
            ' Time triggers are shown as a time span, temperature triggers through the unit
            ' formatter.
            If TriggerType = tTRIGGERTYPE.Time Then
                RLV.SubItems.Add(clsRecipe_by_RoR.TypicalTimeSpanString(TriggerParameter))
            Else
                RLV.SubItems.Add(GlobalsCommon.Value_C_or_F(TriggerParameter, True, False))
            End If

            AsString = GlobalsCommon.RoasterCommands_Description(ActionType)
            ' Only the four override actions carry a target value, and each appends it with its
            ' own unit or formatter.
            If ActionType = GlobalsCommon.tRoasterCommands.Override_Setpoint_Air Then
                AsString &= " To " & GlobalsCommon.Value_C_or_F(ActionParameter, True, False)
            End If
            If ActionType = GlobalsCommon.tRoasterCommands.Override_Setpoint_Power Then
                AsString &= " To " & GlobalsCommon.TranslatePower(CInt(ActionParameter), GlobalsCommon.PwrResolution_By_Version, True)
            End If
            If ActionType = GlobalsCommon.tRoasterCommands.Override_Setpoint_Drumspeed Then
                AsString &= " To " & ActionParameter.ToString & " Hz"
            End If
            If ActionType = GlobalsCommon.tRoasterCommands.Override_Setpoint_ExhaustFan Then
                AsString &= " To " & ActionParameter.ToString & " Pa"
            End If
            RLV.SubItems.Add(AsString)

            If ActionDuration > 0 Then
                RLV.SubItems.Add(clsRecipe_by_RoR.TypicalTimeSpanString(ActionDuration))
            Else
                RLV.SubItems.Add("inf.")
            End If

            Return RLV
        End Function
    End Class

    ''' <summary>
    ''' Orders actions first by trigger type number (Time 1, BeanTemperature 2, AirTemperature 3),
    ''' then by ascending trigger value. So a Time action at 300 sorts before a bean action at 180.
    ''' </summary>
    Public Class clsRecipeActionSorter
        Implements IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            ' Both arguments must be clsRecipeAction objects, otherwise CType throws.
            Dim RAx As clsRecipeAction = CType(x, clsRecipeAction)
            Dim RAy As clsRecipeAction = CType(y, clsRecipeAction)

            If RAx.TriggerType = RAy.TriggerType Then
                Return RAx.TriggerParameter.CompareTo(RAy.TriggerParameter)
            Else
                Return CInt(RAx.TriggerType).CompareTo(CInt(RAy.TriggerType))
            End If
        End Function
    End Class

    ''' <summary>
    ''' One entry per second. Its Count is TotalTime, and an index into it is a play position in
    ''' seconds.
    ''' </summary>
    Public RecipeLines As ArrayList
    ''' <summary>
    ''' Thinned copy of RecipeLines that DrawCurve uses when there are more samples than pixels
    ''' across the drawing area.
    ''' </summary>
    Private RecipeLinesSummary As New ArrayList
    Public RecipeActions As ArrayList
    ''' <summary>
    ''' Stop actions generated during play from actions with a duration. They are not saved, and
    ''' PrepareForNextStart clears them.
    ''' </summary>
    Private RecipeActionsFollowup As ArrayList
    Public BuzzerPoints As ArrayList

    ''' <summary>
    ''' Used as the file name when saving. While it still equals DEFAULT_NAME, SaveRecipe writes
    ''' nothing.
    ''' </summary>
    Public RecipeName As String

    ''' <summary>
    ''' Share of the recipe length spent after first crack, as a percentage. For example, 120
    ''' developing seconds in a 600-second recipe gives 20.
    ''' </summary>
    Public ReadOnly Property DevelopingRatio() As Single
        Get
            If DevelopingTime > 0 And TotalTime > 0 Then
                Return 100.0 * DevelopingTime / TotalTime
            Else
                Return 0
            End If
        End Get
    End Property

    '
    ' Event to be fired whenever the left axis code wants to change a machine setpoint
    '
    Public Event SetpointChange(ByVal NewSp_Air As Integer, ByVal NewFanSpeed_or_DrumPressure As Integer, ByVal NewDrumSpeed As Integer, ByVal NewPowerSetp As Integer)

    '
    ' Event to be fired whenever the recipe has new or fewer or other data
    '
    Public Event RecipeContentsChanged()

    '
    ' Event to be fired whenever the recipe gets a new state
    '
    Public Event RecipeStateChanged()

    '
    ' Event to be fired if the trend reaches the end of the line
    '
    Public Event RecipeFinished()

    '
    ' Event to be fired if a registred buzzer point is reached
    '
    Public Event BuzzerRequested()

    '
    ' Event to be fired if a turning point is found
    '
    Public Event TurningPointFound()

    '
    ' Event to be fired if a recipe action is due
    '
    Public Event RecipeActionRequested(ByVal RA As clsRecipeAction)


    ''' <summary>
    ''' DrawAxis divides the vertical axis range by this to get the gridline count.
    ''' </summary>
    Public Y_TickInterval_degr As Integer = 10
    Public X_NrOfTicks As Integer = 5

    'Recipe Trend Drawevents and tools declaration
    Public LabelFont As New Font("Segoe UI", 10, FontStyle.Regular, GraphicsUnit.Pixel)
    ''' <summary>
    ''' These brushes take the axis text color once, when the instance is created.
    ''' </summary>
    Public LabelBrush As New SolidBrush(usrTrendCore.AxisTextPenColor)
    Public TitleBrush As New SolidBrush(usrTrendCore.AxisTextPenColor)
    Public TrendBackgroundTextBrush As New SolidBrush(usrTrendCore.AxisTextPenColor)
    Public TitleFont As New Font("Segoe UI", 16, FontStyle.Bold, GraphicsUnit.Pixel)
    Public TrendBackgroundTextFont As New Font("Segoe UI", 20, FontStyle.Bold, GraphicsUnit.Pixel)


    ''' <summary>
    ''' The recipe starts empty and stopped. RecipeLinesSummary is created at its declaration, and
    ''' saving stays off until RecipeName is changed.
    ''' </summary>
    Public Sub New(ByVal DefaultPath As String)
        '
        ' Initialize list
        '
        m_DefaultPath = DefaultPath

        RecipeLines = New ArrayList
        BuzzerPoints = New ArrayList
        RecipeActions = New ArrayList
        RecipeActionsFollowup = New ArrayList
        m_CurrentState = STATES.STOPPED

        RecipeName = DEFAULT_NAME         ' Default if none is selected
    End Sub

    ''' <summary>
    ''' Called once per recording tick. It raises RecipeContentsChanged for every sample, so
    ''' listeners are notified once a second while recording.
    ''' </summary>
    Private Sub AppendLine(ByVal AirTempSetp_t As Single, _
                           ByVal FanSpeed_or_DrumPressure_t As Single, _
                           ByVal DrumSpeed_t As Single, _
                           ByVal PowerSetp_t As Single, _
                           ByVal RoasterCommand_t As Single, _
                           ByVal AirTempAct_t As Single, _
                           ByVal BeanTempAct_t As Single, _
                           ByVal RateOfRiseAct_t As Single)
        '
        ' Appends a line to the recipe
        '

        Dim RL As New clsRecipeLine

        ' Taken before the Add, so Index equals the sample's own position in the list.
        RL.Index = RecipeLines.Count
        RL.AirTempSetp = AirTempSetp_t
        RL.FanSpeed_or_DrumPressure = FanSpeed_or_DrumPressure_t
        RL.DrumSpeed = DrumSpeed_t
        RL.PowerSetp = PowerSetp_t
        RL.RoasterCommand = RoasterCommand_t
        RL.AirTempAct = AirTempAct_t
        RL.BeanTempAct = BeanTempAct_t
        RL.RateOfRiseAct = RateOfRiseAct_t

        RecipeLines.Add(RL)

        RaiseEvent RecipeContentsChanged()
    End Sub

    ''' <summary>
    ''' Samples are one per second, so the count is also the recipe length in seconds.
    ''' </summary>
    Public ReadOnly Property TotalTime() As Integer
        Get
            TotalTime = RecipeLines.Count
        End Get
    End Property

    ''' <summary>
    ''' While recording, this is the number of samples so far. Otherwise it is the play position,
    ''' which PrepareForNextStart resets to 0.
    ''' </summary>
    Public ReadOnly Property ElapsedTime() As Integer
        '
        ' Gets the elapsed time (only relevant when playing)
        '
        Get
            If m_CurrentState = STATES.RECORDING Then
                ElapsedTime = RecipeLines.Count
            Else
                ElapsedTime = m_Play_Elapsed
            End If
        End Get
    End Property

    ''' <summary>
    ''' The play position as a percentage of the recipe length: 150 of 600 gives 25. With an empty
    ''' recipe nothing is assigned, so the property returns its default of 0.
    ''' </summary>
    Public ReadOnly Property ElapsedPerc() As Single
        '
        ' Gets the elapsed percentage (only relevant when playing)
        '
        Get
            If m_CurrentState = STATES.PLAY Or m_CurrentState = STATES.PAUSE Then
                If TotalTime > 0 Then
                    ElapsedPerc = 100 * ElapsedTime / TotalTime
                End If
            Else
                ElapsedPerc = 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Changed through the CurrentState setter and also by PrepareForNextStart, which forces
    ''' STOPPED.
    ''' </summary>
    Private m_CurrentState As STATES

    ''' <summary>
    ''' Seconds into playback, and also the index into RecipeLines of the setpoints being sent.
    ''' </summary>
    Private m_Play_Elapsed As Integer
    Private m_Recording As Boolean
    ''' <summary>
    ''' Ticks since recording began. FlushRecipe empties the samples at the same moment, so this
    ''' tracks TotalTime while recording.
    ''' </summary>
    Private m_Rec_Elapsed As Integer

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private TurningPointDetected As Boolean

    ''' <summary>
    ''' Set by RegisterCrack. It makes TmrTick_1s count DevelopingTime from then on.
    ''' </summary>
    Private FirstCrackRegistered As Boolean
    ''' <summary>
    ''' DevelopingTime counts ticks after the first crack. NrOfRegisteredCracks chooses the marker
    ''' identifier in RegisterCrack.
    ''' </summary>
    Public DevelopingTime, NrOfRegisteredCracks As Integer

    ''' <summary>
    ''' Must be called once per second, because every time in this class is a count of these ticks.
    ''' While stopped or paused the counter stays 0, so no turning point is detected and no
    ''' developing time accrues.
    ''' </summary>
    Public Sub TmrTick_1s(ByVal AirTempSetp_t As Single, _
                          ByVal FanSpeed_or_DrumPressure_t As Single, _
                          ByVal DrumSpeed_t As Single, _
                          ByVal PowerSetp_t As Single, _
                          ByVal RoasterCommand_t As Single, _
                          ByVal AirTempAct_t As Single, _
                          ByVal BeanTempAct_t As Single, _
                          ByVal RateOfRiseAct_t As Single)
        ' Stays 0 unless playing or recording, which keeps the turning point check below from
        ' passing.
        Dim Counter As Integer = 0
        Dim BP As clsBuzzerPoint
        Dim NewBP As clsBuzzerPoint

        ' During play, the order is: advance, fire actions, send setpoints, then check markers.
        If m_CurrentState = STATES.PLAY Then
            m_Play_Elapsed += 1

            ' Actions run before the setpoint step, so the finish check there already sees actions
            ' fired on this tick.
            PlayRecipeActions_1s(AirTempAct_t, BeanTempAct_t)
            ' This can raise RecipeFinished and call PrepareForNextStart, which sets STOPPED and
            ' the play position to 0. The marker loop that follows then compares against 0.
            GetSetpointsFromRecipeAndSend()

            '
            ' Check if a buzzer point should be invoked 
            '
            For Each BP In BuzzerPoints
                ' Strictly greater than: a marker at position 30 fires on the tick where the play
                ' position becomes 31.
                If m_Play_Elapsed > BP.Position And BP.BuzzerFired = False Then
                    BP.BuzzerFired = True
                    RaiseEvent BuzzerRequested()
                End If
            Next

            Counter = m_Play_Elapsed
        ElseIf m_CurrentState = STATES.RECORDING Then
            '
            ' Append to Recipe when recording
            '
            AppendLine(AirTempSetp_t, FanSpeed_or_DrumPressure_t, DrumSpeed_t, PowerSetp_t, RoasterCommand_t, _
                       AirTempAct_t, BeanTempAct_t, RateOfRiseAct_t)
            ' Runs after AppendLine, so ElapsedTime already counts this sample. A command change
            ' on the 45th tick gets trigger time 45.
            ExtractRecipeActionsFromRoasterCommands(RoasterCommand_t)
            m_Rec_Elapsed += 1
            Counter = m_Rec_Elapsed
        End If

        '
        ' Detect the Turning point
        '
        If Not TurningPointDetected And Counter > BLOCK_TIME_TP And RateOfRiseAct_t > 0 Then
            ' Fires at most once until ResetStatistics clears the flag. For example, the 21st tick
            ' with a rate of rise of 0.5 detects it.
            TurningPointDetected = True
            RaiseEvent TurningPointFound()
            ' Only a recording stores the turning point as a marker and saves the file. Under the
            ' default name the save writes nothing.
            If m_CurrentState = STATES.RECORDING Then
                NewBP = New clsBuzzerPoint
                NewBP.Position = m_Rec_Elapsed
                NewBP.Identifier = EVENT_IDENTIFIERS.IDENTIFIER_TP
                '
                ' Add the buzzer and save the recipe
                '
                BuzzerPoints.Add(NewBP)
                SaveRecipe()
            End If
        End If

        '
        ' Measure the developing time
        '
        If FirstCrackRegistered And (m_CurrentState = STATES.PLAY Or m_CurrentState = STATES.RECORDING) Then
            ' Paused and stopped ticks do not add to the developing time.
            DevelopingTime += 1
        End If
    End Sub


    ''' <summary>
    ''' Fires each stored action once per run. Time triggers compare against the play position.
    ''' Temperature triggers wait for the turning point, so temperatures reached before it do not
    ''' fire them.
    ''' </summary>
    Private Sub PlayRecipeActions_1s(ByVal AirTempAct_t As Single, _
                                     ByVal BeanTempAct_t As Single)
        Dim RA As clsRecipeAction
        Dim DoTrigger As Boolean
        Dim RA_Follow As clsRecipeAction

        For Each RA In RecipeActions
            If Not RA.Executed Then
                DoTrigger = False
                ' Greater or equal, so after a forward jump every skipped time action fires on the
                ' next tick.
                If RA.TriggerType = clsRecipeAction.tTRIGGERTYPE.Time And m_Play_Elapsed >= RA.TriggerParameter Then
                    DoTrigger = True
                End If
                If RA.TriggerType = clsRecipeAction.tTRIGGERTYPE.AirTemperature And TurningPointDetected And AirTempAct_t >= RA.TriggerParameter Then
                    DoTrigger = True
                End If
                If RA.TriggerType = clsRecipeAction.tTRIGGERTYPE.BeanTemperature And TurningPointDetected And BeanTempAct_t >= RA.TriggerParameter Then
                    DoTrigger = True
                End If

                '
                ' Optionally request a new action
                '
                If DoTrigger Then
                    ' The event is raised before Executed is set, so handlers still see the action
                    ' as not executed.
                    RaiseEvent RecipeActionRequested(RA)
                    RA.Executed = True

                    '
                    ' Optionally add a followup handler/timer for a stop-command
                    '
                    If RA.ActionDuration > 0 Then
                        RA_Follow = New clsRecipeAction
                        RA_Follow.TriggerType = clsRecipeAction.tTRIGGERTYPE.Time
                        ' For example, Discharge_Open fired at 300 with a duration of 15 schedules
                        ' Discharge_Close at 315.
                        RA_Follow.TriggerParameter = m_Play_Elapsed + RA.ActionDuration
                        RA_Follow.ActionDuration = 0
                        RA_Follow.ActionType = GlobalsCommon.tRoasterCommands.None
                        Select Case RA.ActionType
                            Case GlobalsCommon.tRoasterCommands.Discharge_Open
                                RA_Follow.ActionType = GlobalsCommon.tRoasterCommands.Discharge_Close
                            Case GlobalsCommon.tRoasterCommands.Intake_Open
                                RA_Follow.ActionType = GlobalsCommon.tRoasterCommands.Intake_Close
                            Case GlobalsCommon.tRoasterCommands.Flavouring_Start
                                RA_Follow.ActionType = GlobalsCommon.tRoasterCommands.Flavouring_Stop
                            Case GlobalsCommon.tRoasterCommands.Stirrer_Start
                                RA_Follow.ActionType = GlobalsCommon.tRoasterCommands.Stirrer_Stop
                            Case GlobalsCommon.tRoasterCommands.CoolingFan_Start
                                RA_Follow.ActionType = GlobalsCommon.tRoasterCommands.CoolingFan_Stop
                        End Select

                        If Not RA_Follow.ActionType = GlobalsCommon.tRoasterCommands.None Then
                            RecipeActionsFollowup.Add(RA_Follow)
                        End If
                    End If
                End If
            End If
        Next

        ' Stop actions added in the loop above are checked here on the same tick. Each fires once
        ' its rounded trigger time is at or below the play position.
        For Each RA In RecipeActionsFollowup
            If Not RA.Executed Then
                If RA.TriggerType = clsRecipeAction.tTRIGGERTYPE.Time And CInt(RA.TriggerParameter) <= m_Play_Elapsed Then
                    RaiseEvent RecipeActionRequested(RA)
                    RA.Executed = True
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Turns each change of the roaster command into a new time-triggered action. The previous
    ''' value is a Static local, so it persists across calls on this instance.
    ''' </summary>
    Private Sub ExtractRecipeActionsFromRoasterCommands(ByVal RoasterCommand As Single)
        '
        ' Sets a recipe action
        '
        Static RoasterCommand_Prev As Single = 0
        Dim Command As GlobalsCommon.tRoasterCommands
        Dim RA As clsRecipeAction

        If Not RoasterCommand = RoasterCommand_Prev Then
            ' The Single command is converted to the command enum, so the range check works on its
            ' numeric value.
            Command = RoasterCommand
            Select Case Command
                ' Codes 1 to 10 create an action. For example, a change from 0 to 3 on tick 120
                ' adds action 3 at time 120 with no duration. A change back to 0, or to any other
                ' code, only updates the previous value.
                Case 1 To 10
                    '
                    ' Recipe action
                    '
                    RA = New clsRecipeAction
                    RA.ActionType = Command
                    RA.ActionDuration = 0
                    RA.TriggerType = clsRecipeAction.tTRIGGERTYPE.Time
                    RA.TriggerParameter = ElapsedTime
                    RecipeActions.Add(RA)
            End Select
        End If
        RoasterCommand_Prev = RoasterCommand
    End Sub

    ''' <summary>
    ''' Called once per crack. The first call starts developing time. While recording, it also adds
    ''' a marker at the current sample count, as CR1, CR2, or CR3 for the third and later cracks,
    ''' and then saves. Outside recording only the counters change.
    ''' </summary>
    Public Sub RegisterCrack()
        NrOfRegisteredCracks += 1
        FirstCrackRegistered = True

        If CurrentState = clsRecipe_by_RoR.STATES.RECORDING Then
            Dim BP As New clsRecipe_by_RoR.clsBuzzerPoint
            BP.Position = TotalTime
            Select Case NrOfRegisteredCracks
                Case 1
                    BP.Identifier = clsRecipe_by_RoR.EVENT_IDENTIFIERS.IDENTIFIER_CR1
                Case 2
                    BP.Identifier = clsRecipe_by_RoR.EVENT_IDENTIFIERS.IDENTIFIER_CR2
                Case Else
                    BP.Identifier = clsRecipe_by_RoR.EVENT_IDENTIFIERS.IDENTIFIER_CR3
            End Select

            '
            ' Add the buzzer and save the recipe
            '
            BuzzerPoints.Add(BP)
            SaveRecipe()
        End If
    End Sub

    ''' <summary>
    ''' Ends the run when the play position reaches the last sample and every action, including stop
    ''' actions, has run. If actions are still pending, ticks keep advancing past the end with no
    ''' setpoints sent. The last sample itself is never sent. An empty recipe finishes on the first
    ''' tick when no actions are pending.
    ''' </summary>
    Private Sub GetSetpointsFromRecipeAndSend()
        '
        ' Only invoke the setpointchange event if not yet finished
        '
        If m_Play_Elapsed < 0 Or (m_Play_Elapsed >= TotalTime - 1 And AllActionsExecuted()) Then
            RaiseEvent RecipeFinished()
            PrepareForNextStart()
        ElseIf m_Play_Elapsed < TotalTime - 1 Then
            ' The event takes Integer arguments, so the Single setpoints of the current sample are
            ' rounded.
            RaiseEvent SetpointChange(CType(RecipeLines.Item(m_Play_Elapsed), clsRecipeLine).AirTempSetp, CType(RecipeLines.Item(m_Play_Elapsed), clsRecipeLine).FanSpeed_or_DrumPressure, CType(RecipeLines.Item(m_Play_Elapsed), clsRecipeLine).DrumSpeed, CType(RecipeLines.Item(m_Play_Elapsed), clsRecipeLine).PowerSetp)
        End If
    End Sub

    ''' <summary>
    ''' True only when every stored and stop action has run. Empty lists count as done.
    ''' </summary>
    Private Function AllActionsExecuted() As Boolean
        Dim RA As clsRecipeAction
        AllActionsExecuted = False

        For Each RA In RecipeActions
            If Not RA.Executed Then
                Exit Function
            End If
        Next
        For Each RA In RecipeActionsFollowup
            If Not RA.Executed Then
                Exit Function
            End If
        Next

        AllActionsExecuted = True
    End Function

    ''' <summary>
    ''' Jumps the play position by Offset seconds, backwards for a negative value, clamped at 0, and
    ''' sends the new setpoints at once. A jump past the end can finish the run. A rewind leaves
    ''' executed actions marked as executed.
    ''' </summary>
    Public Sub Fast_Fwd_Rev(ByVal Offset As Integer)
        If m_CurrentState = STATES.PLAY Or m_CurrentState = STATES.PAUSE Then
            m_Play_Elapsed = m_Play_Elapsed + Offset
            If m_Play_Elapsed < 0 Then
                ' Correction for negative values
                m_Play_Elapsed = 0
            End If
            GetSetpointsFromRecipeAndSend()
        End If
    End Sub

    ''' <summary>
    ''' Used when a run finishes, on stop, on a fresh play, and after loading. It leaves the turning
    ''' point, cracks and developing time alone; ResetStatistics handles those.
    ''' </summary>
    Private Sub PrepareForNextStart()
        Dim BP As clsBuzzerPoint
        Dim RA As clsRecipeAction
        '
        ' Reset everything in order to prepare a next start
        '
        m_CurrentState = STATES.STOPPED
        m_Play_Elapsed = 0

        '
        ' Reset all buzzers
        '
        For Each BP In BuzzerPoints
            BP.BuzzerFired = False
        Next
        '
        ' Reset all recipe actions
        '
        For Each RA In RecipeActions
            RA.Executed = False
            RA.Busy = False
        Next
        '
        ' Reset all follow up requests and truncate list
        '
        RecipeActionsFollowup.Clear()
        '
        ' Send machine to first setpoint and fire the event
        '
        If RecipeLines.Count > 0 Then
            ' Moves the machine to the first sample's setpoints, but only when the recipe has
            ' samples.
            RaiseEvent SetpointChange(CType(RecipeLines.Item(0), clsRecipeLine).AirTempSetp, CType(RecipeLines.Item(0), clsRecipeLine).FanSpeed_or_DrumPressure, CType(RecipeLines.Item(0), clsRecipeLine).DrumSpeed, CType(RecipeLines.Item(0), clsRecipeLine).PowerSetp)
        End If

        '
        ' Fire the stateChange event
        '
        RaiseEvent RecipeStateChanged()
    End Sub

    ''' <summary>
    ''' Clears everything the tick derives during a run, so the turning point and cracks can be
    ''' detected again.
    ''' </summary>
    Private Sub ResetStatistics()
        DevelopingTime = 0
        NrOfRegisteredCracks = 0
        TurningPointDetected = False
        FirstCrackRegistered = False
    End Sub

    ''' <summary>
    ''' Going from PAUSE to PLAY resumes at the current position. Any other change to PLAY resets
    ''' statistics and rewinds. In that case PrepareForNextStart raises RecipeStateChanged with
    ''' STOPPED before the setter raises it again with PLAY.
    ''' </summary>
    Public Property CurrentState() As STATES
        Get
            Return m_CurrentState
        End Get
        Set(ByVal Value As STATES)
            Select Case Value
                Case STATES.PLAY
                    If Not m_CurrentState = STATES.PAUSE Then
                        ResetStatistics()
                        PrepareForNextStart()
                    End If
                    m_CurrentState = STATES.PLAY
                Case STATES.PAUSE
                    m_CurrentState = STATES.PAUSE
                Case STATES.STOPPED
                    ' Leaving a recording saves it before the play state is reset.
                    If m_CurrentState = STATES.RECORDING Then
                        SaveRecipe()
                    End If
                    PrepareForNextStart()
                    m_CurrentState = STATES.STOPPED
                Case STATES.RECORDING
                    ' Starting a recording discards the loaded recipe, including its markers and
                    ' actions.
                    FlushRecipe()
                    m_Rec_Elapsed = 0
                    m_CurrentState = STATES.RECORDING
                    ResetStatistics()
                    '
                    ' Fire the recipe contents change event only here because
                    ' if not recording, nothing would change in the recipe!
                    ' However, if recording, the appendline function
                    ' would also fire several events
                    ' 
                    RaiseEvent RecipeContentsChanged()
            End Select
            '
            ' In all cases the the state has changed
            '
            RaiseEvent RecipeStateChanged()
        End Set
    End Property

    ''' <summary>
    ''' Writes the samples, then the markers, then the actions, each as nine lines. WriteLine puts
    ''' quotation marks around each string, and LoadRecipe strips them.
    ''' </summary>
    Public Sub SaveRecipe()
        '
        ' Saves the recipe to disk
        '
        Dim FN As Integer
        Dim Filename As String
        Dim RL As clsRecipeLine
        Dim BP As clsBuzzerPoint
        Dim i As Integer
        Dim RL_Field(0 To NUMBER_OF_FIELDS_IN_RC_FILE - 1) As String
        Dim TmpShort As Integer
        Dim RA As clsRecipeAction

        Try
            ' Because of this check, the saves triggered by markers during an unnamed recording
            ' write nothing.
            If Not RecipeName = DEFAULT_NAME Then
                '
                ' Only save if not on default name (early recordings)
                '
                Filename = m_DefaultPath & "\" & RecipeName & DEFAULT_EXTENSION
                ' FreeFile gives the next unused file number for FileOpen.
                FN = FreeFile()

                '
                ' Save recipe lines
                '
                FileOpen(FN, Filename, OpenMode.Output)
                ' Sample records keep their index in field 0 and the air setpoint in field 1, the
                ' same field that other record kinds use for their negative identifier.
                For Each RL In RecipeLines
                    RL_Field(0) = CStr(RL.Index)
                    ' Setpoints are rounded to whole numbers before formatting, so 212.6 is saved
                    ' as 213.0. Measured values in fields 6 to 8 keep one decimal. Numbers are
                    ' written with a point whatever the culture, as Val reads them back.
                    RL_Field(1) = Math.Round(RL.AirTempSetp).ToString("F1", Globalization.CultureInfo.InvariantCulture)
                    RL_Field(2) = Math.Round(RL.FanSpeed_or_DrumPressure).ToString("F1", Globalization.CultureInfo.InvariantCulture)
                    RL_Field(3) = Math.Round(RL.DrumSpeed).ToString("F1", Globalization.CultureInfo.InvariantCulture)
                    RL_Field(4) = Math.Round(RL.PowerSetp).ToString("F1", Globalization.CultureInfo.InvariantCulture)
                    RL_Field(5) = Math.Round(RL.RoasterCommand).ToString("F1", Globalization.CultureInfo.InvariantCulture)
                    RL_Field(6) = RL.AirTempAct.ToString("F1", Globalization.CultureInfo.InvariantCulture)
                    RL_Field(7) = RL.BeanTempAct.ToString("F1", Globalization.CultureInfo.InvariantCulture)
                    RL_Field(8) = RL.RateOfRiseAct.ToString("F1", Globalization.CultureInfo.InvariantCulture)
                    For i = 0 To 8
                        WriteLine(FN, RL_Field(i))
                    Next
                Next

                '
                ' Save buzzer points
                '
                For Each BP In BuzzerPoints
                    ' A marker record holds its position and identifier, followed by seven fields
                    ' of -1.
                    RL_Field(0) = CStr(BP.Position)
                    RL_Field(1) = CStr(BP.Identifier)
                    For TmpShort = 2 To 8
                        RL_Field(TmpShort) = "-1"
                    Next
                    For i = 0 To 8
                        WriteLine(FN, RL_Field(i))
                    Next
                Next

                '
                ' Save recipe actions
                '
                For Each RA In RecipeActions
                    ' An action record holds 0, the action identifier, the trigger type, trigger
                    ' value, action type, duration and action parameter, followed by two fields of
                    ' -1.
                    RL_Field(0) = CStr(0)
                    RL_Field(1) = CStr(EVENT_IDENTIFIERS.IDENTIFIER_RECIPE_ACTION)
                    RL_Field(2) = CStr(RA.TriggerType)
                    ' Str always uses a point as the decimal separator and puts a leading space
                    ' before positive numbers. Val skips that space when reading.
                    RL_Field(3) = Str(RA.TriggerParameter)
                    RL_Field(4) = CStr(RA.ActionType)
                    RL_Field(5) = Str(RA.ActionDuration)
                    RL_Field(6) = Str(RA.ActionParameter)
                    For TmpShort = 7 To 8
                        RL_Field(TmpShort) = "-1"
                    Next
                    For i = 0 To 8
                        WriteLine(FN, RL_Field(i))
                    Next
                Next
                FileClose(FN)
            End If
        Catch ex As Exception
            ' Errors are shown in a message box and are not passed to the caller.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error while saving Recipe")
        End Try
    End Sub

 
    ''' <summary>
    ''' Empties samples, markers and stored actions. Stop actions and the drawing summary are not
    ''' cleared here.
    ''' </summary>
    Public Sub FlushRecipe()
        '
        ' Flushes the recipe from memory
        '
        RecipeLines.Clear()
        BuzzerPoints.Clear()
        RecipeActions.Clear()
    End Sub

    ''' <summary>
    ''' Replaces the current recipe with the file's records, read nine lines at a time until end of
    ''' file. If the last record is short, LineInput fails; the error goes to the message box and
    ''' the records read so far are kept.
    ''' </summary>
    Public Sub LoadRecipe(ByVal Filename As String)
        '
        ' Loads the recipe from the specified filename
        '
        Dim FN As Integer
        Dim RA As clsRecipeAction
        Dim RL_Field(0 To NUMBER_OF_FIELDS_IN_RC_FILE - 1) As Single
        Dim RL As clsRecipeLine
        Dim BP As clsBuzzerPoint
        Dim EventID As EVENT_IDENTIFIERS

        FN = FreeFile()
        Try
            FileOpen(FN, Filename, OpenMode.Input)

            ' Runs only after the open succeeds, so a file that cannot be opened leaves the
            ' current recipe in memory.
            FlushRecipe()

            ' Loop through file
            If Not EOF(FN) Then
                Do
                    ' The quotation marks are removed, and Val then reads the leading number with
                    ' a point as the decimal separator. Text that does not start with a number
                    ' gives 0.
                    RL_Field(0) = CSng(Val(LineInput(FN).Replace(Chr(34), "")))
                    RL_Field(1) = CSng(Val(LineInput(FN).Replace(Chr(34), "")))
                    RL_Field(2) = CSng(Val(LineInput(FN).Replace(Chr(34), "")))
                    RL_Field(3) = CSng(Val(LineInput(FN).Replace(Chr(34), "")))
                    RL_Field(4) = CSng(Val(LineInput(FN).Replace(Chr(34), "")))
                    RL_Field(5) = CSng(Val(LineInput(FN).Replace(Chr(34), "")))
                    RL_Field(6) = CSng(Val(LineInput(FN).Replace(Chr(34), "")))
                    RL_Field(7) = CSng(Val(LineInput(FN).Replace(Chr(34), "")))
                    RL_Field(8) = CSng(Val(LineInput(FN).Replace(Chr(34), "")))

                    ' Field 1 alone decides the record kind. The five marker codes make a marker,
                    ' the action code makes an action, and any other value is read as a sample's
                    ' air setpoint.
                    EventID = CInt(RL_Field(1))
                    Select Case EventID
                        Case EVENT_IDENTIFIERS.IDENTIFIER_LEGACY_BUZZER, EVENT_IDENTIFIERS.IDENTIFIER_TP, EVENT_IDENTIFIERS.IDENTIFIER_CR1, EVENT_IDENTIFIERS.IDENTIFIER_CR2, EVENT_IDENTIFIERS.IDENTIFIER_CR3
                            '
                            ' Old style buzzer point
                            '
                            BP = New clsBuzzerPoint
                            BP.Position = CInt(RL_Field(0))
                            BP.Identifier = CType(RL_Field(1), EVENT_IDENTIFIERS)
                            BuzzerPoints.Add(BP)

                        Case EVENT_IDENTIFIERS.IDENTIFIER_RECIPE_ACTION
                            '
                            ' Recipe action
                            '
                            RA = New clsRecipeAction
                            ' Trigger type and action type come back as numbers and are converted
                            ' to their enums.
                            RA.TriggerType = CInt(RL_Field(2))
                            RA.TriggerParameter = RL_Field(3)
                            RA.ActionType = CInt(RL_Field(4))
                            RA.ActionDuration = RL_Field(5)
                            RA.ActionParameter = RL_Field(6)
                            RecipeActions.Add(RA)
                        Case Else
                            '
                            ' Recipe line
                            '
                            RL = New clsRecipeLine
                            ' The index is taken from the file, not recomputed from the list
                            ' position.
                            RL.Index = RL_Field(0)
                            RL.AirTempSetp = RL_Field(1)
                            RL.FanSpeed_or_DrumPressure = RL_Field(2)
                            RL.DrumSpeed = RL_Field(3)
                            RL.PowerSetp = RL_Field(4)
                            RL.RoasterCommand = RL_Field(5)
                            RL.AirTempAct = RL_Field(6)
                            RL.BeanTempAct = RL_Field(7)
                            RL.RateOfRiseAct = RL_Field(8)
                            RecipeLines.Add(RL)
                    End Select

                    If EOF(FN) Then
                        Exit Do
                    End If

                Loop While -1
            End If

            '
            ' Fire recipecontents changed function
            '
            RaiseEvent RecipeContentsChanged()
            ' Leaves the loaded recipe stopped at position 0 and sends its first setpoints.
            PrepareForNextStart()

            FileClose(FN)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error while loading Recipe")
            FileClose(FN)
        End Try
    End Sub


    ''' <summary>
    ''' Formats seconds as m:ss below an hour and as h:m:ss above it, with only the seconds padded.
    ''' For example, 75 gives 1:15, 3725 gives 1:2:05, and -90 gives -1:30. Whole days are dropped.
    ''' </summary>
    Public Shared Function TypicalTimeSpanString(ByVal TotalSeconds As Double) As String
        '
        ' Get a string with a typical timespan
        '
        Dim tsP As TimeSpan = New TimeSpan(0, 0, Math.Abs(TotalSeconds))
        Dim THours As Integer = tsP.Hours
        Dim TMinutes As Integer = tsP.Minutes
        Dim TSeconds As Integer = tsP.Seconds

        If TotalSeconds < 0 Then
            TypicalTimeSpanString = "-"
        Else
            TypicalTimeSpanString = ""
        End If

        If THours = 0 Then
            TypicalTimeSpanString &= TMinutes & ":" & TSeconds.ToString("d02")
        Else
            TypicalTimeSpanString &= THours & ":" & TMinutes & ":" & TSeconds.ToString("d02")
        End If
    End Function


#Region "April 2018"
#Region "TREND FORM TREE ZETTEN"
    ''' <summary>
    ''' Draws the vertical axis from the global axis range, with a gridline and label every
    ''' Y_TickInterval_degr. It draws one vertical gridline per minute of TotalTime, and then the
    ''' unit label and recipe name above the area. Both pens are created here and disposed at the
    ''' end.
    ''' </summary>
    Public Sub DrawAxis(ByVal g As Graphics, ByVal ClientArea As RectangleF)

        Dim DrawAreaR As RectangleF
        Dim textFormat As StringFormat
        Dim R As RectangleF
        Dim YAxisPen As New Pen(usrTrendCore.AxisLinePenColor, 2)
        Dim GridPen As New Pen(usrTrendCore.GridLinePenColor, 2)

        DrawAreaR = ClientArea
        Dim Max = GlobalsCommon.Axis_Y_Max_a
        Dim Min = GlobalsCommon.Axis_Y_Min_a

        g.DrawLine(YAxisPen, DrawAreaR.X, DrawAreaR.Y, DrawAreaR.X, DrawAreaR.Height + DrawAreaR.Y)

        textFormat = New StringFormat
        R.Width = 75
        R.Height = 30

        ' For example, a range of 0 to 300 with an interval of 10 gives 31 ticks, labelled 0, 10
        ' and so on up to 300.
        Dim V_Nr_of_Ticks As Integer = ((Max - Min) / Y_TickInterval_degr) + 1
        For i As Integer = 0 To V_Nr_of_Ticks - 1
            Dim X As Single = DrawAreaR.X
            ' Tick 0 is at the bottom edge and the last tick at the top.
            Dim Y As Single = (DrawAreaR.Height - (i * (DrawAreaR.Height / (V_Nr_of_Ticks - 1))) + DrawAreaR.Y)
            g.DrawLine(GridPen, X, Y, X + DrawAreaR.Width, Y)
            R.X = X - 30
            R.Y = Y - (LabelFont.Height / 2)
            Dim Value = i * ((Max - Min) / (V_Nr_of_Ticks - 1)) + Min
            Dim vString As String = GlobalsCommon.Value_C_or_F(Value, False, False)
            textFormat.FormatFlags = StringFormatFlags.LineLimit Or StringFormatFlags.NoClip
            g.DrawString(vString, LabelFont, LabelBrush, R, textFormat)
        Next
        g.DrawLine(YAxisPen, DrawAreaR.X, DrawAreaR.Height + DrawAreaR.Y + 1, DrawAreaR.Width + DrawAreaR.X, DrawAreaR.Height + DrawAreaR.Y + 1) ' end teller onder de grafiek
        '
        ' Draw T-axis
        '
        Dim Minutes As Single
        Dim MinuteSpacing As Single

        ' For example, 630 seconds gives 10.5 minutes. Gridlines are then spaced width/10.5 apart
        ' and labelled 0 to 10. Recipes of one minute or less get no time gridlines.
        Minutes = TotalTime / 60
        R.Width = 75
        R.Height = 30

        If Minutes > 1 Then
            MinuteSpacing = DrawAreaR.Width / Minutes
            Dim X As Single = DrawAreaR.X
            Dim Y As Single = DrawAreaR.Y + DrawAreaR.Height
            Dim i As Integer = 0
            Do While i <= Minutes
                g.DrawLine(GridPen, X, Y, X, Y - DrawAreaR.Height)
                R.X = X - 5
                R.Y = Y + 10
                Dim v = i.ToString
                textFormat.FormatFlags = StringFormatFlags.LineLimit
                g.DrawString(v, LabelFont, LabelBrush, R, textFormat)
                X = X + MinuteSpacing
                i += 1
            Loop
        End If

        ' The remaining strings reuse the last text format set in the loops above.
        R.X = DrawAreaR.X - 30
        R.Y = DrawAreaR.Y - 20
        R.Width = 100
        R.Height = 50
        g.DrawString(GlobalsCommon.Units_C_or_F, LabelFont, LabelBrush, R, textFormat) 'graden celcius Y1
        R.X = DrawAreaR.X + 15
        R.Y = DrawAreaR.Y - 18
        R.Width = 300
        R.Height = 50
        g.DrawString(RecipeName, TitleFont, TitleBrush, R, textFormat)

        YAxisPen.Dispose()
        GridPen.Dispose()
    End Sub

    ''' <summary>
    ''' With four or more lines separated by carriage returns, each line is drawn 25 pixels below
    ''' the last: the first red, the second white, the rest black. Shorter text is drawn in one 400
    ''' by 200 box with the shared background brush.
    ''' </summary>
    Public Sub DrawBackgroundtext(ByVal g As Graphics, ByVal ClientArea As RectangleF, ByVal BackgroundText As String)
        '
        ' Draw the recipe data on client area
        '
        Dim ClientAreaR As RectangleF = ClientArea
        Dim ValueArea As RectangleF
        Dim textFormat As New StringFormat(StringFormatFlags.LineLimit)
        Dim X As Single
        Dim Y As Single
        Dim Noflines As Integer = BackgroundText.Split(Chr(13)).Count()
        If Noflines >= 4 Then
            X = ClientAreaR.X + 15
            Y = ClientAreaR.Y + 5
            For i As Integer = 0 To Noflines - 1
                ' Trim removes the line feed left at the start of each part when lines end in a
                ' carriage return and line feed.
                Dim LineText = BackgroundText.Split(Chr(13))(i).Trim()
                Dim textBrush As SolidBrush
                Select Case i
                    Case 0
                        textBrush = New SolidBrush(Color.Red)
                    Case 1
                        textBrush = New SolidBrush(Color.White)
                    Case Else
                        textBrush = New SolidBrush(Color.Black)
                End Select
                g.DrawString(LineText, TrendBackgroundTextFont, textBrush, X, Y)
                textBrush.Dispose()
                Y = Y + 25
            Next
        Else
            ValueArea.X = ClientAreaR.X + 15
            ValueArea.Y = ClientAreaR.Y + 5
            ValueArea.Width = 400
            ValueArea.Height = 200
            g.DrawString(BackgroundText, TrendBackgroundTextFont, TrendBackgroundTextBrush, ValueArea, textFormat)
        End If
    End Sub

    ''' <summary>
    ''' Clamps the value to the axis range, scales it to the height, and flips it because screen Y
    ''' grows downward. With range 0 to 300, height 300 and origin 50, the value 100 maps to 300 -
    ''' 100 + 50 = 250.
    ''' </summary>
    Private Function Value_To_Y(ByVal Value As Double, ByVal ClientHeight As Double, ByVal Y_Origin As Double) As Double
        Dim Max = GlobalsCommon.Axis_Y_Max_a
        Dim Min = GlobalsCommon.Axis_Y_Min_a
        '
        ' Function to translate a value to a Y-value on screen
        ' R.Height is negative, therefore do the substraction to hack the negation
        '
        Value = Math.Max(Value, Min)
        Value = Math.Min(Value, Max)
        Value_To_Y = (Value - Min) * (ClientHeight / (Max - Min))
        Value_To_Y = ClientHeight - Value_To_Y + Y_Origin
    End Function

    ''' <summary>
    ''' Draws seven curves as steps one sample wide, then the markers, the action count, and a
    ''' progress slider. The summary is rebuilt only when the samples-per-pixel ratio changes
    ''' between calls.
    ''' </summary>
    Public Sub DrawCurve(ByVal g As Graphics, ByVal R As RectangleF, Optional ByVal HideCursor As Boolean = False, Optional ByVal Printer As Boolean = False)
        Dim Pen1 As New Pen(Color.Red)
        Dim x, y, x1, y1 As Single
        Dim q As Double
        Dim xpos As Single
        Dim CalcBrush As SolidBrush
        Dim RL As clsRecipeLine

        '
        ' Verify the setpoint if it contains a limitation
        '
        Dim Max = GlobalsCommon.Axis_Y_Max_a
        Dim Min = GlobalsCommon.Axis_Y_Min_a
        ' Keeps its value between calls on this instance, which avoids rebuilding the summary on
        ' every redraw.
        Static q_prev As Single = -1


        '
        ' Set Smoothing mode
        '
        If GlobalsCommon.Anti_Alias Then
            'antialiasing maken
            g.SmoothingMode = SmoothingMode.AntiAlias
        Else
            g.SmoothingMode = SmoothingMode.Default
        End If

        '
        ' Check for compression
        '
        q = RecipeLines.Count / R.Width

        ' For example, 1200 samples in 400 pixels gives q = 3, so the summary keeps samples 0, 3,
        ' 6 and so on up to 1197.
        If q > 1 And Not q = q_prev Then
            '
            ' Only calculate if necessary and only when data is already filled
            '
            RecipeLinesSummary.Clear()
            For V As Integer = 0 To CInt(R.Width - 1)
                ' V*q is a Double and is rounded to an integer index.
                RecipeLinesSummary.Add(RecipeLines.Item(V * q))
            Next
        End If

        q_prev = q

        Dim RLArray As ArrayList
        ' With at most one sample per pixel, the full sample list is drawn.
        If q > 1 Then
            RLArray = RecipeLinesSummary
        Else
            RLArray = RecipeLines
        End If


        '
        ' Draw the 7 recipe lines (if present)
        '
        Dim NrOfSamples As Single = RLArray.Count
        If NrOfSamples < 1 Then
            Exit Sub
        End If


        ' Curves are drawn in this order, so the rate of rise, drawn last, lies on top.
        For LineNr As Integer = 1 To 7
            Dim SampleNr As Integer = 0
            Dim y_Value As Single
            ' Only the rate of rise uses a factor of 10, so 12.5 is plotted at 125 on the
            ' temperature axis. The factor resets to 1 for each curve.
            Dim y_Slope As Single = 1

            For Each RL In RLArray
                Select Case LineNr
                    Case 1
                        y_Value = RL.AirTempSetp
                        Pen1.Color = usrTrendPenPanel.PenColors(1)
                        Pen1.Width = 3
                        Pen1.DashStyle = DashStyle.Solid
                    Case 2
                        y_Value = RL.AirTempAct
                        If Printer Then
                            Pen1.Color = Color.Gray
                        Else
                            Pen1.Color = usrTrendPenPanel.PenColors(0)
                        End If
                        Pen1.Width = 1
                        Pen1.DashStyle = DashStyle.Dot
                    Case 3
                        y_Value = RL.BeanTempAct
                        Pen1.Color = usrTrendPenPanel.PenColors(2)
                        Pen1.Width = 1
                        Pen1.DashStyle = DashStyle.Dot

                    Case 4               ''' power
                        y_Value = RL.PowerSetp
                        Pen1.Color = usrTrendPenPanel.PenColors(8)
                        Pen1.Width = 1
                        Pen1.DashStyle = DashStyle.Solid

                    Case 5
                        y_Value = RL.DrumSpeed
                        Pen1.Color = usrTrendPenPanel.PenColors(7)
                        Pen1.Width = 1
                        Pen1.DashStyle = DashStyle.Solid

                    Case 6
                        y_Value = RL.FanSpeed_or_DrumPressure
                        Pen1.Color = usrTrendPenPanel.PenColors(9)
                        Pen1.Width = 1
                        Pen1.DashStyle = DashStyle.Solid

                    Case 7
                        y_Value = RL.RateOfRiseAct
                        Pen1.Color = usrTrendPenPanel.PenColors(3)
                        Pen1.Width = 1
                        Pen1.DashStyle = DashStyle.Solid
                        y_Slope = 10
                End Select

                '
                ' Only draw if not hidden
                '
                Dim DrawProperty As Boolean = True
                ' Only these four curves can be hidden. Measured air, measured bean temperature
                ' and rate of rise are always drawn.
                If LineNr = 1 And Not Pen_AirSetp_Visible Then DrawProperty = False
                If LineNr = 4 And Not Pen_PowerSetp_Visible Then DrawProperty = False
                If LineNr = 5 And Not Pen_DrumSpeedSetp_Visible Then DrawProperty = False
                If LineNr = 6 And Not Pen_DrumPressureSetp_Visible Then DrawProperty = False

                If LineNr = 1 And Pen_AirSetp_Selected Then Pen1.Width += 2
                If LineNr = 4 And Pen_PowerSetp_Selected Then Pen1.Width += 2
                If LineNr = 5 And Pen_DrumSpeedSetp_Selected Then Pen1.Width += 2
                If LineNr = 6 And Pen_DrumPressureSetp_Selected Then Pen1.Width += 2
                If LineNr = 7 And Pen_RoRSetp_Selected Then Pen1.Width += 2

                If DrawProperty Then
                    ' The first sample draws a flat segment. Each later sample draws a vertical
                    ' step from the previous level to its own, then a flat segment one sample
                    ' width long.
                    If SampleNr = 0 Then
                        x = R.X
                        y = CSng(Value_To_Y(y_Value * y_Slope, R.Height, R.Y))
                        x1 = CSng(x + (1.0 / NrOfSamples * R.Width))
                        y1 = y                                                                ' maak y1 even groot als y
                        g.DrawLine(Pen1, x, y, x1, y1)
                    Else
                        x = x1
                        y = y1
                        y1 = CSng(Value_To_Y(y_Value * y_Slope, R.Height, R.Y))
                        g.DrawLine(Pen1, x, y, x1, y1)
                        x1 = CSng(x + (1.0 / NrOfSamples * R.Width))
                        y = y1
                        g.DrawLine(Pen1, x, y, x1, y1)
                    End If
                End If

                ' Records each sample's air setpoint segment as a hit area 5 pixels tall. This is
                ' stored even when that curve is hidden.
                If LineNr = 1 Then
                    Dim ImageDim As Single = 5
                    RL.ImagePosition.X = x
                    RL.ImagePosition.Y = y - ((ImageDim - 1) / 2)
                    RL.ImagePosition.Width = x1 - x
                    RL.ImagePosition.Height = ImageDim
                End If

                SampleNr += 1
            Next ' foreach recipeline
        Next ' for LineNr

        '
        ' Draw the buzzers
        '
        Dim DotRadius As Single = 4
        Dim Rect As Rectangle
        Dim BP As clsBuzzerPoint
        For Each BP In BuzzerPoints
            ' x places the marker in proportion to its position in the recipe. The loop below
            ' stops at the sample whose index equals Position, and takes that sample's air
            ' setpoint for y.
            x = CSng(R.X + ((BP.Position / TotalTime) * R.Width))
            Dim Pos As Integer = 0
            For Each RL In RecipeLines
                Pos += 1
                y = CSng(Value_To_Y(RL.AirTempSetp, R.Height, R.Y))
                If BP.Position < Pos Then Exit For
            Next
            Rect.X = CInt(x - DotRadius)
            Rect.Y = CInt(y - DotRadius)
            Rect.Width = CInt(DotRadius * 2)
            Rect.Height = CInt(DotRadius * 2)
            BP.ImagePosition = Rect

            CalcBrush = New SolidBrush(Color.Yellow)
            ' Turning points are black, cracks are orange, and other markers are yellow.
            Select Case BP.Identifier
                Case EVENT_IDENTIFIERS.IDENTIFIER_TP
                    CalcBrush.Color = Color.Black
                Case EVENT_IDENTIFIERS.IDENTIFIER_CR1, EVENT_IDENTIFIERS.IDENTIFIER_CR2, EVENT_IDENTIFIERS.IDENTIFIER_CR3
                    CalcBrush.Color = Color.Orange
                Case Else
                    CalcBrush.Color = Color.Yellow
            End Select
            g.FillEllipse(CalcBrush, Rect)
            CalcBrush.Dispose()
        Next

        '
        ' Draw Recipe actions
        '
        If RecipeActions.Count > 0 Then
            Dim sf As New StringFormat()
            ' Only the number of actions is written, near the top right of the area.
            g.DrawString("Recipe actions: " & RecipeActions.Count.ToString, LabelFont, LabelBrush, R.X + R.Width - 90, R.Y - 12, sf)
        End If

        '
        ' Progress slider
        '
        Dim BarHeight As Integer
        Dim SlideColor As SolidBrush = New SolidBrush(Color.FromArgb(52, 73, 94))
        ' The slider is not drawn while recording, or when the caller asks to hide it.
        If Not HideCursor And Not CurrentState = STATES.RECORDING Then
            BarHeight = 6
            ' For example, ElapsedPerc of 25 on a 400-pixel width places the knob 100 pixels in.
            xpos = CSng(R.X + ((R.Width * ElapsedPerc) * 0.01))
            y = R.Y + R.Height + 20

            g.FillRectangle(SlideColor, R.X, y, xpos - R.X, BarHeight)
            g.FillRectangle(Brushes.LightGray, xpos, y, R.Width - xpos + R.X, BarHeight)

            ' Bean images
            g.DrawImage(My.Resources.Bean_10x11, xpos - 5, y - 5)
            ' The elapsed time is written beside the knob, using the same formatting as the list
            ' view.
            g.DrawString(TypicalTimeSpanString(ElapsedTime), LabelFont, Brushes.Black, xpos + 8, y - 5)
        End If

        Pen1.Dispose()
        SlideColor.Dispose()
    End Sub
#End Region


#End Region
End Class
