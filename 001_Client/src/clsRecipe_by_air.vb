' Holds a recipe as a list of timed setpoint lines plus buzzer points, and either plays it back or
' records it from live setpoints, driven by a tick from the caller. In PLAY, TmrTick_1s advances
' the elapsed seconds, CalculateRecipeLineNr maps them onto a line, and SetpointChange is raised
' only when that line changes; past the end RecipeFinished is raised and the recipe resets to
' STOPPED. In RECORDING, the same tick extends the current line's duration and appends a new line
' whenever any incoming setpoint differs from the previous tick's. The CurrentState setter handles
' every mode change, and going from RECORDING to STOPPED saves the recipe. Recipes are stored as
' nine numeric lines per entry, .RCP files can be converted into that format, and DrawAxis and
' DrawCurve render the setpoints as step trends with a playback cursor.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing

Public Class clsRecipe_by_air

#Region "Fields"
    ''' <summary>
    ''' SaveRecipe writes nothing while RecipeName equals this value, so a recipe stays unsaved
    ''' until it is given another name.
    ''' </summary>
    Private Const DEFAULT_NAME As String = "NoName"
    ''' <summary>
    ''' Appended to RecipeName by SaveRecipe to build the file name inside m_DefaultPath.
    ''' </summary>
    Public Const DEFAULT_EXTENSION As String = ".RC3"
#Region "Reading and storing the recipe"
    ''' <summary>
    ''' Folder that SaveRecipe writes into; LoadRecipe takes a full path from its caller instead.
    ''' </summary>
    Private m_DefaultPath As String
#End Region
#Region "Status"
    Enum STATES
        STOPPED
        PLAY
        PAUSE
        RECORDING
    End Enum
    ''' <summary>
    ''' Starts at STOPPED; changed by the CurrentState setter and by ResetRecipe, which returns it
    ''' to STOPPED.
    ''' </summary>
    Private m_CurrentState As STATES
#End Region
#Region "PLAY"
    ''' <summary>
    ''' Index of the line whose setpoints were last sent; GetSetpointsFromRecipeAndSend raises
    ''' SetpointChange only when the newly computed index differs from this.
    ''' </summary>
    Private m_Play_LineNr_prev As Integer
    Private m_Play_LineNr As Integer
    ''' <summary>
    ''' Seconds played so far; advanced by each PLAY tick and moved by Fast_Fwd_Rev, which clamps it
    ''' at zero.
    ''' </summary>
    Private m_Play_Elapsed As Integer
#End Region
#Region "RECORDING"
    Private m_Recording As Boolean
    ''' <summary>
    ''' Index of the line being extended while recording; starts at 1 because the setter places two
    ''' lines before the first tick.
    ''' </summary>
    Private m_Rec_LineNr As Integer
    ''' <summary>
    ''' Seconds on the current recorded line; copied into its Duration each tick and zeroed when a
    ''' new line is started.
    ''' </summary>
    Private m_Rec_SecNr As Integer
    ''' <summary>
    ''' Seconds since recording began; TotalTime and ElapsedTime return this instead of the line sum
    ''' while recording.
    ''' </summary>
    Private m_Rec_SecTotal As Integer
    ''' <summary>
    ''' The Previous fields hold the setpoints of the preceding tick and the Current fields those of
    ''' this tick; recording appends a line when any pair differs.
    ''' </summary>
    Private m_PreviousSP_Temperature As Integer
    Private m_CurrentSP_Temperature As Integer
    Private m_PreviousSP_FanSpeed As Integer
    Private m_CurrentSP_FanSpeed_or_DrumPressure As Integer
    Private m_PreviousSP_DrumSpeed As Integer
    Private m_CurrentSP_DrumSpeed As Integer
    Private m_PreviousSP_PowerSetp As Integer
    Private m_CurrentSP_PowerSetp As Integer
    Private m_Previous_RoasterCommand As Integer
    Private m_Current_RoasterCommand As Integer
#End Region
#End Region

#Region "Properties"
    Public Event SetpointChange(ByVal NewTemperature As Integer, ByVal NewFanSpeed_or_DrumPressure As Integer, ByVal NewDrumSpeed As Integer, ByVal NewPowerSetp As Integer, ByVal NewRoasterCommand As Integer)
    Public Event RecipeContentsChanged()
    Public Event RecipeStateChanged()
    Public Event RecipeFinished()
    Public Event BuzzerRequested()
    ''' <summary>
    ''' One step of the recipe, holding its setpoints for Duration seconds; in a file, an entry with
    ''' negative Temperature is read as a buzzer point instead.
    ''' </summary>
    Public Class RecipeLine
        Public Duration As Integer
        Public Temperature As Single
        Public FanSpeed_or_DrumPressure As Single
        Public DrumSpeed As Single
        Public PowerSetp As Single
        Public RoasterCommand As Single

        ''' <summary>
        ''' The reserve values are only read and written by LoadRecipe and SaveRecipe.
        ''' </summary>
        Public Reserve_2 As Single
        Public Reserve_3 As Single
        Public Reserve_4 As Single
        ''' <summary>
        ''' Filled by DrawCurve, for the temperature curve, with the bounds of this line's
        ''' horizontal segment.
        ''' </summary>
        Public ImagePosition As Rectangle
    End Class
    Public Class BuzzerPoint
        ''' <summary>
        ''' Set once the buzzer has been requested during the current play run; ResetRecipe clears
        ''' it.
        ''' </summary>
        Public BuzzerFired As Boolean
        Public Position As Integer 'In seconds
        Public ImagePosition As Rectangle
    End Class
    ''' <summary>
    ''' Holds RecipeLine objects in play order; TmrTick_1s keeps the first entry at Duration 0, so
    ''' it only supplies the starting setpoints.
    ''' </summary>
    Public RecipeLines As ArrayList
    Public BuzzerPoints As ArrayList
    Public RecipeName As String
#End Region

#Region "Methods: Constructor"
    Public Sub New(ByVal DefaultPath As String)
        'Constructor
        m_DefaultPath = DefaultPath
        RecipeLines = New ArrayList
        BuzzerPoints = New ArrayList
        m_CurrentState = STATES.STOPPED
        RecipeName = DEFAULT_NAME
    End Sub
#End Region

#Region "Methods: Adding recipe lines"
    ''' <summary>
    ''' Adds a line at the end and notifies listeners; the recorder calls it with duration 0 and
    ''' grows that duration on later ticks.
    ''' </summary>
    Public Sub AppendLine(ByVal Duration_s As Integer, ByVal Temperature_t As Single, ByVal FanSpeed_or_DrumPressure_t As Single, ByVal DrumSpeed_t As Single, ByVal PowerSetp_t As Single, ByVal RoasterCommand_t As Single)
        Dim R As New RecipeLine
        R.Duration = Duration_s : R.Temperature = Temperature_t : R.FanSpeed_or_DrumPressure = FanSpeed_or_DrumPressure_t : R.DrumSpeed = DrumSpeed_t : R.PowerSetp = PowerSetp_t : R.RoasterCommand = RoasterCommand_t
        RecipeLines.Add(R)
        RaiseEvent RecipeContentsChanged()
    End Sub
#End Region

#Region "Methods: Properties based on prepared data   (tot_elapsed new)"
    ''' <summary>
    ''' Sums the line durations, e.g. 0 + 60 + 30 gives 90; while recording the recorded seconds are
    ''' returned instead.
    ''' </summary>
    Public ReadOnly Property TotalTime() As Integer
        'Gets the total time of the recipe, in seconds
        Get
            Dim T As Integer = 0
            Dim R As RecipeLine
            For Each R In RecipeLines
                T += R.Duration
            Next
            If Me.CurrentState <> STATES.RECORDING Then
                Return T
            Else
                Return m_Rec_SecTotal
            End If
        End Get
    End Property
    Public ReadOnly Property ElapsedTime() As Integer
        'Gets the already elapsed time, in seconds
        Get
            If m_CurrentState = STATES.RECORDING Then
                Return m_Rec_SecTotal
            Else
                Return m_Play_Elapsed
            End If
        End Get
    End Property
    ''' <summary>
    ''' In PLAY or PAUSE returns elapsed over total as a percentage (45 of 90 s gives 50); with a
    ''' total of 0 the Get ends without a Return and yields 0. While recording it returns the
    ''' seconds on the current line capped at 100, and in STOPPED it returns 100, placing the cursor
    ''' at the end.
    ''' </summary>
    Public ReadOnly Property ElapsedPerc() As Single
        'Gets the already elapsed time in Percentages
        'Usefull for drawing the recipe-curve-cursor
        Get
            If m_CurrentState = STATES.PLAY Or m_CurrentState = STATES.PAUSE Then
                If TotalTime > 0 Then
                    Return CSng(ElapsedTime * 100 / TotalTime)
                End If
            ElseIf m_CurrentState = STATES.RECORDING Then
                If m_Rec_SecNr < 100 Then
                    Return m_Rec_SecNr
                Else
                    Return 100.0!
                End If
            Else
                Return 100.0!
            End If
        End Get
    End Property
    ''' <summary>
    ''' Picks the recorder's index while recording and the playback index in every other state.
    ''' </summary>
    Public ReadOnly Property CurrentRecipe_LineNr() As Integer
        'Used by TheControl in order to display the actual recipe-line for all entry-boxes for the user to view
        Get
            If m_CurrentState = STATES.RECORDING Then
                Return m_Rec_LineNr
            Else
                Return m_Play_LineNr
            End If
        End Get
    End Property
#End Region

#Region "Methods: Timer method every second from the scheduler -> records or plays the recipe"
    ''' <summary>
    ''' Called by the scheduler with the step in seconds and the live setpoints; the setpoints are
    ''' stored on every tick in any state, so entering RECORDING later starts from the latest
    ''' values.
    ''' </summary>
    Public Sub TmrTick_1s(ByVal TimeStep_sec As Integer, ByVal SP_Temperature As Integer, ByVal SP_FanSpeed_or_DrumPressure As Integer, ByVal SP_DrumSpeed As Integer, ByVal SP_PowerSetp As Integer, ByVal RoasterCommand As Integer)
        m_CurrentSP_Temperature = SP_Temperature : m_CurrentSP_FanSpeed_or_DrumPressure = SP_FanSpeed_or_DrumPressure : m_CurrentSP_DrumSpeed = SP_DrumSpeed : m_CurrentSP_PowerSetp = SP_PowerSetp : m_Current_RoasterCommand = RoasterCommand

        'Rule1: If the first RecipeLine has a duration different than zero
        '       (it can happen conecutive to an STP) set it back to zero
        If RecipeLines.Count > 0 AndAlso CType(RecipeLines(0), RecipeLine).Duration <> 0 Then
            CType(RecipeLines(0), RecipeLine).Duration = 0
            RaiseEvent RecipeContentsChanged()
        End If

        If m_CurrentState = STATES.PLAY Then
            'In play mode, get the new setpoints and send them to the control
            'And evaluate the meeting of a buzzer-point
            m_Play_Elapsed += TimeStep_sec
            GetSetpointsFromRecipeAndSend()
            Dim B As BuzzerPoint
            ' Each buzzer fires once per run, when elapsed time has strictly passed its position;
            ' all unfired points behind the playhead fire on the same tick, e.g. after a fast
            ' forward past several of them.
            For Each B In BuzzerPoints
                If m_Play_Elapsed > B.Position And Not B.BuzzerFired Then
                    B.BuzzerFired = True
                    RaiseEvent BuzzerRequested()
                End If
            Next
        ElseIf m_CurrentState = STATES.RECORDING Then
            'In REC mode, record the current setpoints into the recipe
            m_Rec_SecNr += TimeStep_sec
            m_Rec_SecTotal += TimeStep_sec
            ' The duration is written before the change check, so the tick on which a setpoint
            ' changes still counts toward the old line; a change in the 11th second leaves that
            ' line at 11 s and the new line at 0.
            CType(RecipeLines(m_Rec_LineNr), RecipeLine).Duration = m_Rec_SecNr

            ' Uses non-short-circuit Or to compare all five setpoints with the values stored at
            ' the end of the previous tick.
            If m_CurrentSP_Temperature <> m_PreviousSP_Temperature _
                Or m_CurrentSP_FanSpeed_or_DrumPressure <> m_PreviousSP_FanSpeed _
                Or m_CurrentSP_DrumSpeed <> m_PreviousSP_DrumSpeed _
                Or m_CurrentSP_PowerSetp <> m_PreviousSP_PowerSetp _
                Or m_Current_RoasterCommand <> m_Previous_RoasterCommand _
                Then
                AppendLine(0, m_CurrentSP_Temperature, m_CurrentSP_FanSpeed_or_DrumPressure, m_CurrentSP_DrumSpeed, m_CurrentSP_PowerSetp, m_Current_RoasterCommand)
                m_Rec_SecNr = 0
                m_Rec_LineNr += 1
            End If
            RaiseEvent RecipeContentsChanged()
        End If
        ' Updated on every tick in every state, so the first recording tick compares against the
        ' tick just before recording began.
        m_PreviousSP_Temperature = m_CurrentSP_Temperature : m_PreviousSP_FanSpeed = m_CurrentSP_FanSpeed_or_DrumPressure : m_PreviousSP_DrumSpeed = m_CurrentSP_DrumSpeed : m_PreviousSP_PowerSetp = m_CurrentSP_PowerSetp : m_Previous_RoasterCommand = m_Current_RoasterCommand
    End Sub
    Private Sub GetSetpointsFromRecipeAndSend()
        'Private - only called from within this class
        m_Play_LineNr = CalculateRecipeLineNr(m_Play_Elapsed)
        If m_Play_LineNr <> m_Play_LineNr_prev Then
            If m_Play_LineNr < 0 Then
                RaiseEvent RecipeFinished()
                ResetRecipe()
            Else
                RaiseEvent SetpointChange( _
                    CInt(CType(RecipeLines(m_Play_LineNr), RecipeLine).Temperature), _
                    CInt(CType(RecipeLines(m_Play_LineNr), RecipeLine).FanSpeed_or_DrumPressure), _
                    CInt(CType(RecipeLines(m_Play_LineNr), RecipeLine).DrumSpeed), _
                    CInt(CType(RecipeLines(m_Play_LineNr), RecipeLine).PowerSetp), _
                    CInt(CType(RecipeLines(m_Play_LineNr), RecipeLine).RoasterCommand) _
                    )
            End If
        End If
        ' After a reset both indexes are 0, so this assignment keeps them equal.
        m_Play_LineNr_prev = m_Play_LineNr
    End Sub
    ''' <summary>
    ''' Acts only in PLAY or PAUSE; the new position is sent at once, even while paused, and moving
    ''' past the end finishes and resets the recipe as normal playback would. Buzzers are not
    ''' evaluated here, and moving backward does not re-arm them.
    ''' </summary>
    Public Sub Fast_Fwd_Rev(ByVal Offset As Integer)
        'Moves the playing point (seconds) back and forth -> GUI: click
        If m_CurrentState = STATES.PLAY Or m_CurrentState = STATES.PAUSE Then
            m_Play_Elapsed += Offset
            If m_Play_Elapsed < 0 Then
                m_Play_Elapsed = 0
            End If
            GetSetpointsFromRecipeAndSend()
        End If
    End Sub
    Private Function CalculateRecipeLineNr(ByVal SecondsElapsed As Integer) As Integer
        'Gets the recipe line number corresponding to a time in the recipe -> -1 if the time is outside the recipe time
        Dim R As RecipeLine
        Dim Accumulated As Integer = 0
        CalculateRecipeLineNr = 0
        If SecondsElapsed >= TotalTime Then
            CalculateRecipeLineNr = -1
        Else
            If RecipeLines.Count > 0 Then
                For J As Integer = 0 To RecipeLines.Count - 1
                    R = CType(RecipeLines.Item(J), RecipeLine)
                    Accumulated += R.Duration
                    If Accumulated >= SecondsElapsed Then
                        CalculateRecipeLineNr = J
                        Exit Function
                    End If
                Next
            End If
        End If
    End Function
    Private Sub ResetRecipe()
        'Play has finished; return to the beginning status and set the first setpoints
        'Or the equipment needs the buzzer at that timepoint again
        m_CurrentState = STATES.STOPPED
        m_Play_LineNr = 0
        m_Play_LineNr_prev = 0
        m_Play_Elapsed = 0

        For Each B As BuzzerPoint In BuzzerPoints
            B.BuzzerFired = False
        Next

        If RecipeLines.Count > 0 Then
            RaiseEvent SetpointChange( _
                                        CInt(CType(RecipeLines(0), RecipeLine).Temperature), _
                                        CInt(CType(RecipeLines(0), RecipeLine).FanSpeed_or_DrumPressure), _
                                        CInt(CType(RecipeLines(0), RecipeLine).DrumSpeed), _
                                        CInt(CType(RecipeLines(0), RecipeLine).PowerSetp), _
                                        0 _
                                        )
        End If
        ' Raised here and again by the CurrentState setter, so a setter call that resets raises
        ' RecipeStateChanged twice.
        RaiseEvent RecipeStateChanged()
    End Sub
#End Region

#Region "Methods: Play, rec, ... commands for GUI-interface"
    ''' <summary>
    ''' Leaves the recorder and playback counters untouched; callers reset those themselves.
    ''' </summary>
    Public Sub FlushRecipe()
        'Clears any existing recipe, ready to record a new one
        RecipeLines.Clear()
        'Clear also the Buzzer points with respective times (STP commands)
        BuzzerPoints.Clear()
    End Sub
    Public Property CurrentState() As STATES
        Get
            Return m_CurrentState
        End Get
        Set(ByVal Value As STATES)
            Select Case Value
                Case STATES.PLAY
                    ' Resuming from PAUSE keeps the elapsed time and the fired buzzers; from any
                    ' other state ResetRecipe runs first and briefly sets STOPPED before PLAY is
                    ' assigned.
                    If m_CurrentState <> STATES.PAUSE Then
                        'If PAUSE -> STATES.PLAY, only re-start the generator
                        'Else -> re-set the recipe and start from the beginning
                        '(Reset also re-arms the Buzzer timepoints in order to fire them fresh again)
                        ResetRecipe()
                    End If
                    m_CurrentState = STATES.PLAY
                Case STATES.PAUSE
                    'If PAUSE at the end of the recipe, can be STOP!
                    m_CurrentState = STATES.PAUSE
                Case STATES.STOPPED
                    ' Saving comes before the reset so the recorded lines are written out;
                    ' SaveRecipe skips the write while RecipeName is still the default.
                    If m_CurrentState = STATES.RECORDING Then
                        'Save the recording into the designated file (same RecipeName)
                        SaveRecipe()
                    End If
                    'Reset also re-arms the Buzzer timepoints in order to fire them fresh again
                    ResetRecipe()
                    m_CurrentState = STATES.STOPPED
                ' Entering recording discards the current recipe and its buzzer points.
                Case STATES.RECORDING
                    ' Important : To stop recording, simply press STOP button!
                    FlushRecipe()
                    m_Rec_LineNr = 0
                    ' Setting first 2 setpoints in order to prepare a trigger
                    AppendLine(0, m_CurrentSP_Temperature, m_CurrentSP_FanSpeed_or_DrumPressure, m_CurrentSP_DrumSpeed, m_CurrentSP_PowerSetp, m_Current_RoasterCommand)
                    m_Rec_LineNr += 1
                    AppendLine(0, m_CurrentSP_Temperature, m_CurrentSP_FanSpeed_or_DrumPressure, m_CurrentSP_DrumSpeed, m_CurrentSP_PowerSetp, m_Current_RoasterCommand)
                    m_Rec_SecNr = 0
                    m_Rec_SecTotal = 0
                    m_CurrentState = STATES.RECORDING
                    'and raise the event to redraw the VIEW (recipe trends, cursor end of recipe, ...)
                    RaiseEvent RecipeContentsChanged()
            End Select
            RaiseEvent RecipeStateChanged()
        End Set
    End Property
#End Region

#Region "Methods: Convert .RCP into .RC3"
    Public Sub ConvertRecipes()
        Dim F As Integer = FreeFile()
        Try
            ' Dir with a pattern starts the enumeration, and each later Dir() without arguments
            ' returns the next match, ending with an empty string.
            Dim D As String = Dir(GlobalsCommon.RecipePath & "\*.RCP", vbNormal)
            While D <> ""
                F = FreeFile()
                FileOpen(F, GlobalsCommon.RecipePath & "\" & D, OpenMode.Input)
                'Clears a possible existing previous recipe, ready to load a new one
                FlushRecipe()
                ' Each .RCP entry is two lines, duration then temperature; fan or drum pressure
                ' and drum speed are set to 50 and power to 0, and a negative temperature turns
                ' the entry into a buzzer point at that duration.
                If Not EOF(F) Then
                    Do
                        Dim R As New RecipeLine
                        R.Duration = CInt(LineInput(F))
                        R.Temperature = CSng(LineInput(F))
                        R.FanSpeed_or_DrumPressure = 50
                        R.DrumSpeed = 50
                        R.PowerSetp = 0
                        If R.Temperature >= 0 Then
                            RecipeLines.Add(R)
                        Else
                            Dim B As New BuzzerPoint
                            B.Position = R.Duration
                            Me.BuzzerPoints.Add(B)
                        End If
                        If EOF(F) Then Exit Do
                    Loop While True
                End If
                FileClose(F)
                ' The recipe name is the file name up to its first dot, so SaveRecipe writes a
                ' .RC3 with the same base name into m_DefaultPath.
                RecipeName = D.Split(CType(".", Char))(0)
                SaveRecipe()
                Dim FI As New IO.FileInfo(GlobalsCommon.RecipePath & "\" & D)
                Dim B_fs As Scripting.FileSystemObject = New Scripting.FileSystemObjectClass
                If Not B_fs.FolderExists(GlobalsCommon.RecipePath & "\RCP_BACKUP") Then
                    B_fs.CreateFolder(GlobalsCommon.RecipePath & "\RCP_BACKUP")
                End If
                ' The converted .RCP is then moved into an RCP_BACKUP subfolder, created on first
                ' use, so a later run does not find it again.
                B_fs.MoveFile(FI.FullName, FI.DirectoryName & "\RCP_BACKUP\" & FI.Name)
                B_fs = Nothing
                D = Dir()
            End While
        Catch EX As Exception
            ' Any error ends the whole conversion loop; the current file number is closed and the
            ' message shown.
            FileClose(F)
            MsgBox(EX.Message, vbExclamation, "Converting .RCP recipes")
        End Try
        ' Runs after success and failure alike, leaving the instance STOPPED at time 0 with the
        ' recipe last read.
        ResetRecipe()
    End Sub
#End Region

#Region "Methods: Load / save"
    ''' <summary>
    ''' Writes nine values per recipe line, rounding the Single fields with Math.Round, which sends
    ''' halves to the even neighbour (2.5 becomes 2). Buzzer points follow as their position plus
    ''' eight -1 values, so on reload their temperature field is negative and LoadRecipe turns them
    ''' back into buzzer points.
    ''' </summary>
    Public Sub SaveRecipe()
        'Saves the recipe to the designated path and filename
        Try
            If RecipeName <> DEFAULT_NAME Then
                Dim FileName As String = m_DefaultPath & "\" & RecipeName & DEFAULT_EXTENSION
                Dim F As Integer = FreeFile()
                FileOpen(F, FileName, OpenMode.Output)
                For Each R As RecipeLine In RecipeLines
                    WriteLine(F, R.Duration)
                    WriteLine(F, Math.Round(R.Temperature))
                    WriteLine(F, Math.Round(R.FanSpeed_or_DrumPressure))
                    WriteLine(F, Math.Round(R.DrumSpeed))
                    WriteLine(F, Math.Round(R.PowerSetp))
                    WriteLine(F, Math.Round(R.RoasterCommand))
                    WriteLine(F, Math.Round(R.Reserve_2))
                    WriteLine(F, Math.Round(R.Reserve_3))
                    WriteLine(F, Math.Round(R.Reserve_4))
                Next
                For Each B As BuzzerPoint In BuzzerPoints
                    WriteLine(F, B.Position)
                    For I As Integer = 1 To 8
                        WriteLine(F, -1)
                    Next
                Next
                FileClose(F)
                RaiseEvent RecipeContentsChanged()
            End If
        Catch EX As Exception
            MsgBox(EX.Message, vbExclamation, "Error while saving Recipe")
        End Try
    End Sub
    ''' <summary>
    ''' Reads nine lines per entry until end of file; if the file ends partway through an entry
    ''' LineInput throws, and the handler reports it and closes the file, keeping the entries
    ''' already added.
    ''' </summary>
    Public Sub LoadRecipe(ByVal Filename As String)
        'Loads the recipe from the designated path
        Dim F As Integer = FreeFile()
        Try
            FileOpen(F, Filename, OpenMode.Input)
            'Clears a possible existing previous recipe, ready to load a new one
            FlushRecipe()
            If Not EOF(F) Then
                Do
                    Dim R As New RecipeLine
                    R.Duration = CInt(LineInput(F))
                    R.Temperature = CSng(LineInput(F))
                    R.FanSpeed_or_DrumPressure = CSng(LineInput(F))
                    R.DrumSpeed = CSng(LineInput(F))
                    R.PowerSetp = CSng(LineInput(F))
                    R.RoasterCommand = CSng(LineInput(F))
                    R.Reserve_2 = CSng(LineInput(F))
                    R.Reserve_3 = CSng(LineInput(F))
                    R.Reserve_4 = CSng(LineInput(F))
                    If R.Temperature >= 0 Then
                        RecipeLines.Add(R)
                    Else
                        Dim B As New BuzzerPoint
                        B.Position = R.Duration
                        Me.BuzzerPoints.Add(B)
                    End If
                    If EOF(F) Then Exit Do
                Loop While True
            End If
            RaiseEvent RecipeContentsChanged()
            ResetRecipe()
            FileClose(F)
        Catch EX As Exception
            MsgBox(EX.Message, vbExclamation, "Error while loading Recipe")
            FileClose(F)
        End Try
    End Sub
#End Region

#Region "Methods: Drawing the trends"
    ''' <summary>
    ''' Draws the left and bottom axes with ticks and labels, then the units text, the recipe name
    ''' and the caller's background text. Both tick loops divide by the tick count minus one, so
    ''' each count needs to be at least two.
    ''' </summary>
    Public Sub DrawAxis(ByVal g As Graphics, ByVal ClientArea As RectangleF, ByVal BackgroundText As String)
        Dim PenAxis As New Pen(Color.Black, 2)
        Dim PenTicks As New Pen(Color.Black, 1)
        Dim CurveArea As RectangleF = ClientArea
        Dim Y_Scale_Max As Single = Axis_Y_Max_a
        Dim Y_Scale_Min As Single = Axis_Y_Min_a

        g.DrawLine(PenAxis, CurveArea.X, CurveArea.Y, CurveArea.X, CurveArea.Height + CurveArea.Y)

        Dim LblRect As New RectangleF
        Dim FormLbl As New StringFormat

        LblRect.Width = 75
        LblRect.Height = 30

        For I As Integer = 0 To Y_NrOfTicks - 1
            Dim X_position As Single = CurveArea.X
            ' Ticks run upward from the bottom: with height 200, top 0 and five ticks they fall at
            ' y 200, 150, 100, 50 and 0, labelled in equal steps from Axis_Y_Min_a to
            ' Axis_Y_Max_a.
            Dim Y_position As Single = CurveArea.Height - I * (CurveArea.Height / (Y_NrOfTicks - 1)) + CurveArea.Y
            g.DrawLine(PenTicks, X_position, Y_position, X_position - 5, Y_position)
            LblRect.X = X_position - 30
            LblRect.Y = CSng(Y_position - Me.LabelFont.Height / 2)
            Dim A As Single = I * ((Y_Scale_Max - Y_Scale_Min) / (Y_NrOfTicks - 1)) + Y_Scale_Min
            Dim S As String = Value_C_or_F(A, False, False)
            FormLbl.FormatFlags = StringFormatFlags.LineLimit Or StringFormatFlags.NoClip
            g.DrawString(S, Me.LabelFont, Me.LabelBrush, LblRect, FormLbl)
        Next I

        g.DrawLine(PenAxis, CurveArea.X, CurveArea.Height + CurveArea.Y, CurveArea.Width + CurveArea.X, CurveArea.Height + CurveArea.Y)

        For I As Integer = 0 To X_NrOfTicks - 1
            Dim X_position As Single = CurveArea.X + I * (CurveArea.Width / (X_NrOfTicks - 1))
            Dim Y_position As Single = CurveArea.Y + CurveArea.Height
            g.DrawLine(PenTicks, X_position, Y_position, X_position, Y_position + 5)
            LblRect.X = X_position - 10
            LblRect.Y = Y_position + 8
            ' Time labels are spread evenly over TotalTime and shown as minutes:seconds; a 600 s
            ' recipe with five ticks gives 0:00, 2:30, 5:00, 7:30 and 10:00.
            Dim A_s As New TimeSpan(0, 0, CInt(I * (Me.TotalTime / (X_NrOfTicks - 1))))
            Dim A_min As Integer = CInt(Math.Floor(A_s.TotalMinutes))
            Dim A_sec As Integer = A_s.Seconds
            Dim S As String = CStr(A_min) & ":" & A_sec.ToString("d02")
            FormLbl.FormatFlags = StringFormatFlags.LineLimit
            g.DrawString(S, Me.LabelFont, Me.LabelBrush, LblRect, FormLbl)
        Next I

        LblRect.X = CurveArea.X - 35
        LblRect.Y = CurveArea.Y + 15
        LblRect.Width = 100
        LblRect.Height = 50
        g.DrawString(Units_C_or_F(), Me.LabelFont, Me.LabelBrush, LblRect, FormLbl)

        LblRect.X = CurveArea.Width / 2 - 20
        LblRect.Y = CurveArea.Y - 5
        LblRect.Width = 300
        LblRect.Height = 50
        g.DrawString(RecipeName, Me.TitleFont, Me.TitleBrush, LblRect, FormLbl)

        LblRect.X = CurveArea.X + 15
        LblRect.Y = CurveArea.Y + 5
        LblRect.Width = 400
        LblRect.Height = 200
        g.DrawString(BackgroundText, Me.TrendBackgroundTextFont, Me.TrendBackgroundTextBrush, LblRect, FormLbl)

        ' Only the pens created here are disposed; fonts and brushes are the public fields.
        PenAxis.Dispose()
        PenTicks.Dispose()
    End Sub
    ''' <summary>
    ''' Draws each selected setpoint as a step curve across R, then buzzer markers and, unless
    ''' hidden or recording, a vertical cursor at ElapsedPerc. Returns without drawing when
    ''' TotalTime is 0, which also keeps the divisions below from using it.
    ''' </summary>
    Public Sub DrawCurve(ByVal g As Graphics, ByVal R As RectangleF, Optional ByVal HideCursor As Boolean = False)
        Dim PenCurve As New Pen(Color.Red, 2)
        Dim X1 As Single : Dim Y1 As Single : Dim X2 As Single : Dim Y2 As Single
        Dim RL As RecipeLine
        Dim value_t As Single
        Dim Y_Scale_max As Single = Axis_Y_Max_a
        Dim Y_Scale_min As Single = Axis_Y_Min_a
        If Me.TotalTime = 0 Then
            Exit Sub
        End If
        'Draw one curve for each setpoint
        For P As Integer = 1 To 4
            ' The first line gives a horizontal run from the left edge; each later line adds a
            ' vertical step from the previous value to its own, then a run of width Duration /
            ' TotalTime * R.Width, e.g. 60 s of a 90 s recipe on 300 px spans 200 px.
            Dim cnt As Integer = 0
            For Each RL In Me.RecipeLines
                Select Case P
                    Case 1
                        value_t = RL.Temperature : PenCurve.Color = Color.Red
                    Case 2
                        value_t = RL.FanSpeed_or_DrumPressure : PenCurve.Color = Color.Orange
                    Case 3
                        value_t = RL.DrumSpeed : PenCurve.Color = Color.Brown
                    Case 4
                        value_t = CSng(RL.PowerSetp * 16.6666) : PenCurve.Color = Color.DarkGreen
                End Select
                ' And binds tighter than Or, so each pair tests one Recipe_SP_ value together with
                ' its curve number.
                If Recipe_SP_Temperature And P = 1 Or Recipe_SP_FanSpeed_or_DrumPressure And P = 2 Or Recipe_SP_DrumSpeed And P = 3 Or Recipe_SP_Power And P = 4 Then
                    If cnt = 0 Then
                        X1 = R.X
                        Y1 = CSng(Me.Value_To_Y(value_t, R.Height, R.Y))
                        X2 = CSng(X1 + RL.Duration / Me.TotalTime * R.Width)
                        Y2 = Y1
                        g.DrawLine(PenCurve, X1, Y1, X2, Y2)
                    Else
                        X1 = X2
                        Y1 = Y2
                        Y2 = CSng(Me.Value_To_Y(value_t, R.Height, R.Y))
                        g.DrawLine(PenCurve, X1, Y1, X2, Y2)
                        X2 = CSng(X1 + RL.Duration / Me.TotalTime * R.Width)
                        Y1 = Y2
                        g.DrawLine(PenCurve, X1, Y1, X2, Y2)
                    End If
                    ' Only the temperature curve stores segment bounds: a rectangle 5 px tall
                    ' around the run, written into the line's ImagePosition.
                    If P = 1 Then
                        Dim D = 5.0!
                        RL.ImagePosition.X = CInt(X1)
                        RL.ImagePosition.Y = CInt(Y1 - (D - 1) / 2)
                        RL.ImagePosition.Width = CInt(X2 - X1)
                        RL.ImagePosition.Height = CInt(D)
                    End If
                    cnt += 1
                End If
            Next
        Next
        Dim W = 4.0!
        Dim ImageRectangle As Rectangle

        For Each B As BuzzerPoint In Me.BuzzerPoints
            ' A buzzer's X comes from its position in seconds; its Y is the temperature of the
            ' line whose cumulative end passes that position, e.g. with durations 0, 60, 30 a
            ' buzzer at 70 s sits on the third line's value.
            X1 = CSng(R.X + B.Position / Me.TotalTime * R.Width)
            Dim cTotal As Integer = 0
            For Each RL In Me.RecipeLines
                cTotal += RL.Duration
                Y1 = CSng(Me.Value_To_Y(RL.Temperature, R.Height, R.Y))
                If B.Position < cTotal Then Exit For
            Next
            ' The marker is an 8 by 8 yellow circle centred on that point, and its bounds are
            ' stored on the buzzer point.
            ImageRectangle.X = CInt(X1 - W)
            ImageRectangle.Y = CInt(Y1 - W)
            ImageRectangle.Width = CInt(W * 2)
            ImageRectangle.Height = CInt(W * 2)
            B.ImagePosition = ImageRectangle
            g.FillEllipse(Brushes.Yellow, ImageRectangle)
        Next

        'Draw the cursor with the current position

        PenCurve.Color = Color.Gold : PenCurve.Width = 3
        ' ElapsedPerc is a percentage, so 0.01 turns it into a fraction of the width.
        X1 = CSng(R.X + (R.Width * Me.ElapsedPerc * 0.01)) : Y1 = R.Y
        X2 = X1 : Y2 = R.Y + R.Height
        If Not HideCursor And Not Me.CurrentState = STATES.RECORDING Then
            g.DrawLine(PenCurve, X1, Y1, X2, Y2)
        End If
        PenCurve.Dispose()

    End Sub

    ''' <summary>
    ''' Clamps the value into the axis range and maps it linearly so the minimum lands at the
    ''' bottom: with range 0 to 300, height 200 and origin 10, a value of 150 gives 200 - 100 + 10 =
    ''' 110.
    ''' </summary>
    Private Function Value_To_Y(ByVal Value As Double, ByVal ClientHeight As Double, ByVal Y_Origin As Double) As Double
        Dim Y_Max As Single = Axis_Y_Max_a
        Dim Y_Min As Single = Axis_Y_Min_a
        Value = Math.Max(Value, Y_Min) : Value = Math.Min(Value, Y_Max)
        'I have a rectangle clipped between Y-max and Y-min along the vertical axis
        'I want to express the location of Value along that vertyical rectangle from 0 (top) to Height (bottom)
        Dim V As Double = (Value - Y_Min) * (ClientHeight / (Y_Max - Y_Min)) ' Expressed in units of Y = Height .. 0 (all distance from the bottom)
        V = ClientHeight - V + Y_Origin ' Now expressed upwards and added the Y_Origin
        Return V
    End Function
#End Region

#Region "Public properties"
    ''' <summary>
    ''' Tick counts for DrawAxis; each is used as a divisor after subtracting one.
    ''' </summary>
    Public Y_NrOfTicks As Integer = 5
    Public X_NrOfTicks As Integer = 5
    Public LabelFont As New Font("Segoe UI", 10, FontStyle.Regular, GraphicsUnit.Pixel)
    Public LabelBrush As New SolidBrush(Color.Black)
    Public TitleBrush As New SolidBrush(Color.Gray)
    Public TrendBackgroundTextBrush As New SolidBrush(Color.Black)
    Public TitleFont As New Font("Segoe UI", 16, FontStyle.Bold, GraphicsUnit.Pixel)
    Public TrendBackgroundTextFont As New Font("Segoe UI", 20, FontStyle.Bold, GraphicsUnit.Pixel)
#End Region

End Class
