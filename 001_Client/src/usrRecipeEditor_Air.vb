Imports LogServices.RealtimeData

''' <summary>
''' The air recipe editor (.RC3 in RecipePath): name, new, load, save, record, play, pause, stop and
''' the curve. Each second the recipe gets the roaster's setpoints and its command (tag 77), read
''' from the Server; the setpoints it plays are written back. The screen hands it the roaster's
''' resource and online state.
''' </summary>
Public Class usrRecipeEditor_Air
    Friend WithEvents CurrentRecipe As clsRecipe_by_air
    Private RJ_Read, RJ_Write As RemoteJob
    Private SP_Temperature, SP_FanSpeed_or_DrumPressure, SP_DrumSpeed, SP_Power, RoasterCommand As Integer
    Private HasDrumPressure As Boolean
    Public OpcResource As String = ""
    Public Device_is_Online As Boolean

    Public Sub New()
        InitializeComponent()
        ' The jobs join the list before the realtime client's thread starts to walk it.
        RJ_Read = New RemoteJob
        RJ_Write = New RemoteJob
        RealtimeClient.JobList.Add(RJ_Read)
        RealtimeClient.JobList.Add(RJ_Write)
        ' DrawCurve draws only the setpoints whose flag is set.
        Recipe_SP_Temperature = True : Recipe_SP_FanSpeed_or_DrumPressure = True : Recipe_SP_DrumSpeed = True : Recipe_SP_Power = True
        CurrentRecipe = New clsRecipe_by_air(RecipePath)
        CurrentRecipe.ConvertRecipes()
        TB_Name.Text = CurrentRecipe.RecipeName
        ListRecipes()
    End Sub

    Private Sub ListRecipes()
        CB_Recipes.Items.Clear()
        CB_Recipes.Items.AddRange(RecipeNames(clsRecipe_by_air.DEFAULT_EXTENSION))
    End Sub

    Private Sub Tmr_1s_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tmr_1s.Tick
        ' Results in the order of the tags asked below. The fan button sets the drum pressure where
        ' the roaster has one, as on the roaster panel.
        If RJ_Read.IsDone Then
            SP_Temperature = CInt(Val(RJ_Read.JobResults(0)))
            HasDrumPressure = (CInt(Val(RJ_Read.JobResults(2))) <> -999)
            SP_FanSpeed_or_DrumPressure = CInt(Val(RJ_Read.JobResults(If(HasDrumPressure, 2, 1))))
            SP_DrumSpeed = CInt(Val(RJ_Read.JobResults(3)))
            SP_Power = CInt(Val(RJ_Read.JobResults(4)))
            RoasterCommand = CInt(Val(RJ_Read.JobResults(5)))
        End If
        CurrentRecipe.TmrTick_1s(1, SP_Temperature, SP_FanSpeed_or_DrumPressure, SP_DrumSpeed, SP_Power, RoasterCommand)
        If Device_is_Online Then
            RJ_Read.StartJob(JobTypeNr.Source2_ReadPlcValues, OpcResource, New String() {58, 63, 61, 62, 64, 77}, Nothing)
        End If
        PB_Curve.Invalidate()
    End Sub

    ''' <summary>The setpoint tags of the roaster panel, and the command on tag 77 when there is one.</summary>
    Private Sub CurrentRecipe_SetpointChange(ByVal NewTemperature As Integer, ByVal NewFanSpeed_or_DrumPressure As Integer, ByVal NewDrumSpeed As Integer, ByVal NewPowerSetp As Integer, ByVal NewRoasterCommand As Integer) Handles CurrentRecipe.SetpointChange
        If OpcResource = "" Then Exit Sub
        Dim Tags As New List(Of String) From {"58", If(HasDrumPressure, "61", "63"), "62", "64"}
        Dim Values As New List(Of String) From {NewTemperature, NewFanSpeed_or_DrumPressure, NewDrumSpeed, NewPowerSetp}
        If NewRoasterCommand > 0 Then
            Tags.Add("77")
            Values.Add(NewRoasterCommand)
        End If
        RJ_Write.StartJob(JobTypeNr.Source3_WritePlcValues, OpcResource, Tags.ToArray, Values.ToArray)
    End Sub

    Private Sub CurrentRecipe_Changed() Handles CurrentRecipe.RecipeContentsChanged, CurrentRecipe.RecipeStateChanged
        PB_Curve.Invalidate()
    End Sub

    Private Sub CurrentRecipe_BuzzerRequested() Handles CurrentRecipe.BuzzerRequested
        Beep()
    End Sub

    Private Sub PB_Curve_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PB_Curve.Paint
        ' The margins leave room for the tick labels, as in the bean recipe's VisualizeCurve.
        Dim R As New RectangleF(35, 10, PB_Curve.Width - 85, PB_Curve.Height - 60)
        Dim State As String = ""
        If CurrentRecipe.CurrentState <> clsRecipe_by_air.STATES.STOPPED Then State = CurrentRecipe.CurrentState.ToString
        CurrentRecipe.DrawAxis(e.Graphics, R, State)
        CurrentRecipe.DrawCurve(e.Graphics, R)
    End Sub

    Private Sub TB_Name_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TB_Name.TextChanged
        CurrentRecipe.RecipeName = TB_Name.Text
    End Sub

    Private Sub BT_New_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_New.Click
        CurrentRecipe = New clsRecipe_by_air(RecipePath)
        TB_Name.Text = CurrentRecipe.RecipeName
        PB_Curve.Invalidate()
    End Sub

    Private Sub BT_Load_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Load.Click
        CurrentRecipe.LoadRecipe(RecipePath & "\" & CB_Recipes.Text & clsRecipe_by_air.DEFAULT_EXTENSION)
        TB_Name.Text = CB_Recipes.Text
    End Sub

    Private Sub BT_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Save.Click
        CurrentRecipe.SaveRecipe()
        ListRecipes()
    End Sub

    Private Sub BT_Rec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Rec.Click
        CurrentRecipe.CurrentState = clsRecipe_by_air.STATES.RECORDING
    End Sub

    Private Sub BT_Play_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Play.Click
        CurrentRecipe.CurrentState = clsRecipe_by_air.STATES.PLAY
    End Sub

    Private Sub BT_Pause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Pause.Click
        CurrentRecipe.CurrentState = clsRecipe_by_air.STATES.PAUSE
    End Sub

    ''' <summary>Stop saves a recording under its name; the list shows it.</summary>
    Private Sub BT_Stop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Stop.Click
        CurrentRecipe.CurrentState = clsRecipe_by_air.STATES.STOPPED
        ListRecipes()
    End Sub

    Private Sub usrRecipeEditor_Air_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RJ_Read.DisposeRequest = True
        RJ_Write.DisposeRequest = True
    End Sub
End Class
