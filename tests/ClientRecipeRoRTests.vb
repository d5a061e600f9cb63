Imports System.IO
Imports Client
Imports Xunit

''' <summary>
''' C6 and C7: the RoR recipe editor and the recipe actions as the Client joins them, against a
''' Server in Simulation; then the rules of clsRecipe_by_RoR that they rest on.
''' </summary>
Public Class ClientRecipeRoRTests

    Private Shared Function WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Double = 15) As Boolean
        Return PumpUntil(Condition, Seconds)
    End Function

    ''' <summary>Closes every message box that opens while Body runs; returns their titles.</summary>
    Private Shared Function MessageBoxesWhile(ByVal Body As Action) As List(Of String)
        Dim Titles As New List(Of String)
        Dim Answer As New Windows.Forms.Timer With {.Interval = 100, .Enabled = True}
        AddHandler Answer.Tick, Sub()
                                    For Each Frm As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).ToList
                                        If Frm.GetType.Name.Contains("MessageBox") Then Titles.Add(Frm.Text) : Frm.Close()
                                    Next
                                End Sub
        Try
            Body()
        Finally
            Answer.Dispose()
        End Try
        Return Titles
    End Function

    ''' <summary>
    ''' A Server in Simulation on a free port and a Client started as a program starts (a realtime
    ''' client of its own) connected to it; Body gets the Client's screen once the RoR editor has
    ''' read the roaster's values.
    ''' </summary>
    Private Shared Sub WithClient(ByVal Body As Action(Of usrProcTrendRecipe))
        Dim Port As String = CStr(FreeLoopbackPort())
        SaveSetting("MeltavikLogServerV5", "Settings", "RealtimeServerPort", Port)
        SaveSetting("MeltavikLogClientV5", "Settings", "RealtimeServerPort", Port)
        ServerHarness.ConfigureRoasters({LogServices.Common.tCpuType.S7_1200})
        Dim Srv As Server.frmMain = ServerHarness.StartBehindLicence()
        Dim Main As Client.frmMain = Nothing
        Try
            Srv.Mode_Simu.PerformClick()
            Server.frmConnect_Simatic1.Disconnect()
            Server.frmMain.DLL_TAGS(0, 58).NewValue = "180"
            GlobalsCommon.RealtimeClient = New LogServices.RealtimeData.clsRealtimeClient
            Main = New Client.frmMain
            Main.Show()
            Dim Screen As usrProcTrendRecipe = Main.Controls.OfType(Of usrProcTrendRecipe).Single
            Assert.True(WaitFor(Function() CType(ServerHarness.GetPrivate(Screen.RecipeEditor_by_RoR, "Live"), Single())(0) = 180))
            Body(Screen)
        Finally
            If Main IsNot Nothing Then Main.Close()
            ServerHarness.Stop_(Srv)
            DeleteSetting("MeltavikLogServerV5", "Settings", "RealtimeServerPort")
            DeleteSetting("MeltavikLogClientV5", "Settings", "RealtimeServerPort")
        End Try
    End Sub

    Private Shared Function RecipeEvents() As List(Of Integer)
        Dim Ids As New List(Of Integer)
        DbCommand1.CommandText = "SELECT event_id FROM eventlog WHERE event_id BETWEEN 100 AND 208 ORDER BY event_seq"
        Using Reader As SQLite.SQLiteDataReader = DbCommand1.ExecuteReader
            Do While Reader.Read
                Ids.Add(Reader.GetInt32(0))
            Loop
        End Using
        Return Ids
    End Function

    Private Shared Function AirSetpointOfRoaster() As String
        Return CStr(Server.frmMain.DLL_TAGS(0, 58).CurrentValue)
    End Function

    <Fact>
    Public Sub C6_RecordSaveLoadPlay_WritesSetpoints_LogsSessionsAndEvents()
        WithClient(Sub(Screen)
                       Dim Editor As usrRecipeEditor_RoR = Screen.RecipeEditor_by_RoR
                       Editor.CB_Name.Text = "RoR_C6"
                       Editor.BT_Record.PerformClick()
                       Assert.Equal(clsTrendPen.tTimingModus.Recipe_Rec_or_Play, Screen.TrendMod.TrendCore.TimingModus)
                       Assert.True(WaitFor(Function() Editor.CurrentRecipe.TotalTime >= 4))
                       ' The session being recorded has no end yet: it is listed as n.a.
                       Using Sessions As New frmSessionSelect
                           Sessions.Show()
                           Assert.Equal("n.a.", Sessions.ListView1.Items(0).SubItems(1).Text)
                       End Using
                       Editor.BT_Crack.PerformClick()
                       Editor.BT_Stop.PerformClick()
                       Assert.Equal(clsTrendPen.tTimingModus.RealTime, Screen.TrendMod.TrendCore.TimingModus)
                       Dim Lines As Integer = Editor.CurrentRecipe.TotalTime

                       Editor.BT_New.PerformClick()
                       Assert.Equal(0, Editor.CurrentRecipe.TotalTime)
                       Editor.CB_Name.Text = "RoR_C6"
                       Editor.BT_Load.PerformClick()
                       Assert.Equal(Lines, Editor.CurrentRecipe.TotalTime)
                       Assert.Equal(clsRecipe_by_RoR.EVENT_IDENTIFIERS.IDENTIFIER_CR1, CType(Editor.CurrentRecipe.BuzzerPoints(0), clsRecipe_by_RoR.clsBuzzerPoint).Identifier)
                       Assert.Equal(180.0F, CType(Editor.CurrentRecipe.RecipeLines(1), clsRecipe_by_RoR.clsRecipeLine).AirTempSetp)

                       ' Load sent the first line's setpoints. The operator then turns the air setpoint
                       ' down; play writes the recipe's back.
                       Assert.True(WaitFor(Function() CType(ServerHarness.GetPrivate(Editor, "RJ_WriteSetp"), LogServices.RealtimeData.RemoteJob).IsDone))
                       Server.frmMain.DLL_TAGS(0, 58).NewValue = "150"
                       Assert.True(WaitFor(Function() AirSetpointOfRoaster() = "150"))
                       Editor.BT_Play.PerformClick()
                       Assert.Equal(clsTrendPen.tTimingModus.Recipe_Rec_or_Play, Screen.TrendMod.TrendCore.TimingModus)
                       Assert.True(WaitFor(Function() AirSetpointOfRoaster() = "180"))
                       Assert.True(WaitFor(Function() Editor.CurrentRecipe.CurrentState = clsRecipe_by_RoR.STATES.STOPPED))
                       Assert.Equal(clsTrendPen.tTimingModus.RealTime, Screen.TrendMod.TrendCore.TimingModus)

                       Assert.Equal({event_id_RECIPE_REC_START, event_id_REGISTERED_1st_CRACK, event_id_RECIPE_REC_FINISH,
                                     event_id_RECIPE_PLAY_START, event_id_RECIPE_PLAY_FINISH}, RecipeEvents())
                       ' Both runs are sessions, closed, in the session list.
                       DbCommand1.CommandText = "SELECT count(*) FROM sessions WHERE time_end > time_start"
                       Assert.Equal(2L, CLng(DbCommand1.ExecuteScalar))
                       Using Sessions As New frmSessionSelect
                           Sessions.Show()
                           Assert.Equal({"RoR_C6", "RoR_C6"}, Sessions.ListView1.Items.Cast(Of ListViewItem).Select(Function(Item) Item.SubItems(2).Text))
                       End Using
                   End Sub)
    End Sub

    <Fact>
    Public Sub C7_ActionAddedInDialog_SentDuringPlay_ShownExecutedInLiveView()
        Dim Recipe As New clsRecipe_by_RoR(RecipePath)
        Recipe.RecipeName = "RoR_C7"
        For i As Integer = 0 To 5
            Recipe.RecipeLines.Add(New clsRecipe_by_RoR.clsRecipeLine With {.Index = i, .AirTempSetp = 180, .FanSpeed_or_DrumPressure = 105, .DrumSpeed = 54})
        Next
        Recipe.SaveRecipe()
        WithClient(Sub(Screen)
                       Dim Editor As usrRecipeEditor_RoR = Screen.RecipeEditor_by_RoR
                       Editor.CB_Name.Text = "RoR_C7"
                       Editor.BT_Load.PerformClick()

                       ' Actions..., New..., then "Setpoint T-Air to 200 at 0:02" and Ok twice.
                       Dim Listed As Integer = -1
                       Dim Steps As New Windows.Forms.Timer With {.Interval = 200, .Enabled = True}
                       AddHandler Steps.Tick, Sub()
                                                  Dim Open As List(Of Windows.Forms.Form) = Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).ToList
                                                  Dim Edit As frmRecipeActionsEdit = Open.OfType(Of frmRecipeActionsEdit).FirstOrDefault(Function(F) F.Visible)
                                                  Dim List As frmRecipeActions = Open.OfType(Of frmRecipeActions).FirstOrDefault(Function(F) F.Visible)
                                                  If Edit IsNot Nothing Then
                                                      Edit.CB_Triggertype.SelectedItem = clsRecipe_by_RoR.clsRecipeAction.tTRIGGERTYPE.Time
                                                      Edit.UpDn_TriggerValue_b.Value = 2
                                                      Edit.CB_Action.SelectedItem = tRoasterCommands.Override_Setpoint_Air
                                                      Edit.UpDn_ActionParameter.Value = 200
                                                      Edit.PB_Ok.PerformClick()
                                                  ElseIf List IsNot Nothing AndAlso Listed = -1 Then
                                                      Listed = 0
                                                      ' Invoked, so that this tick returns while the edit dialog is open.
                                                      List.BeginInvoke(New Action(AddressOf List.PB_New.PerformClick))
                                                  ElseIf List IsNot Nothing Then
                                                      Listed = List.ListView1.Items.Count
                                                      Steps.Enabled = False
                                                      List.PB_Ok.PerformClick()
                                                  End If
                                              End Sub
                       Editor.BT_Actions.PerformClick()
                       Steps.Dispose()
                       Assert.Equal(1, Listed)
                       Dim Action As clsRecipe_by_RoR.clsRecipeAction = Editor.CurrentRecipe.RecipeActions(0)
                       Assert.Equal(2.0F, Action.TriggerParameter)
                       Assert.Equal(200.0F, Action.ActionParameter)

                       Editor.BT_Play.PerformClick()
                       ' The roaster panel's live view of the actions.
                       Dim Roaster As usrRoasterSettings = Screen.RoasterSettings
                       ServerHarness.CallPrivate(Roaster, "PictureBox7_Click", Roaster, EventArgs.Empty)
                       Dim Live As frmRecipeActions = ServerHarness.GetPrivate(Roaster, "RecipeActionsLive")
                       Assert.Same(Editor.CurrentRecipe, Live.EditObject)
                       Assert.True(WaitFor(Function() Live.ListView1.Items.Count = 1 AndAlso Live.ListView1.Items(0).BackColor = Color.Green))
                       Assert.True(WaitFor(Function() Server.My.MyProject.Forms.frmRoasterCommands.RoasterCommandAsInteger = tRoasterCommands.Override_Setpoint_Air))
                       Assert.True(WaitFor(Function() Editor.CurrentRecipe.CurrentState = clsRecipe_by_RoR.STATES.STOPPED))
                       ' The override held for the rest of the run.
                       Assert.Equal("200", AirSetpointOfRoaster())
                       Assert.Contains(event_id_RECIPE_ACTION_EXECUTED, RecipeEvents())
                       Live.PB_Ok.PerformClick()
                       Assert.False(Live.Visible)
                       Live.Dispose()
                   End Sub)
    End Sub

    <Fact>
    Public Sub RecipeFile_RoundTrip_NoNameUnsaved_MissingAndCutFilesKeepWhatWasRead()
        Dim Folder As String = Path.Combine(Path.GetTempPath, "RoR" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Folder)
        Try
            Dim Saved As New clsRecipe_by_RoR(Folder)
            Saved.RecipeLines.Add(New clsRecipe_by_RoR.clsRecipeLine With {.AirTempSetp = 212.6, .PowerSetp = 51, .BeanTempAct = 95.34, .RateOfRiseAct = 12.5})
            Saved.RecipeLines.Add(New clsRecipe_by_RoR.clsRecipeLine With {.Index = 1, .AirTempSetp = 215})
            Saved.BuzzerPoints.Add(New clsRecipe_by_RoR.clsBuzzerPoint With {.Position = 1, .Identifier = clsRecipe_by_RoR.EVENT_IDENTIFIERS.IDENTIFIER_CR2})
            Saved.RecipeActions.Add(New clsRecipe_by_RoR.clsRecipeAction With {.TriggerType = clsRecipe_by_RoR.clsRecipeAction.tTRIGGERTYPE.BeanTemperature,
                                    .TriggerParameter = 190, .ActionType = tRoasterCommands.Intake_Open, .ActionDuration = 15, .ActionParameter = 2.5})
            Saved.SaveRecipe()
            Assert.Empty(Directory.GetFiles(Folder))
            Saved.RecipeName = "Round"
            ' A culture with a decimal comma saves the same file.
            Dim Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            Saved.SaveRecipe()
            Threading.Thread.CurrentThread.CurrentCulture = Culture
            Dim FileName As String = Folder & "\Round" & clsRecipe_by_RoR.DEFAULT_EXTENSION

            Dim Loaded As New clsRecipe_by_RoR(Folder)
            Loaded.LoadRecipe(FileName)
            Assert.Equal(2, Loaded.TotalTime)
            Dim First As clsRecipe_by_RoR.clsRecipeLine = Loaded.RecipeLines(0)
            Assert.Equal({213.0F, 51.0F, 95.3F, 12.5F}, {First.AirTempSetp, First.PowerSetp, First.BeanTempAct, First.RateOfRiseAct})
            Dim BP As clsRecipe_by_RoR.clsBuzzerPoint = Loaded.BuzzerPoints.Cast(Of clsRecipe_by_RoR.clsBuzzerPoint).Single
            Assert.Equal(clsRecipe_by_RoR.EVENT_IDENTIFIERS.IDENTIFIER_CR2, BP.Identifier)
            Assert.Equal(1, BP.Position)
            Dim RA As clsRecipe_by_RoR.clsRecipeAction = Loaded.RecipeActions.Cast(Of clsRecipe_by_RoR.clsRecipeAction).Single
            Assert.Equal(clsRecipe_by_RoR.clsRecipeAction.tTRIGGERTYPE.BeanTemperature, RA.TriggerType)
            Assert.Equal({190.0F, 15.0F, 2.5F}, {RA.TriggerParameter, RA.ActionDuration, RA.ActionParameter})
            Assert.Equal(tRoasterCommands.Intake_Open, RA.ActionType)

            ' A missing file leaves the recipe as it was.
            Dim Titles As List(Of String) = MessageBoxesWhile(Sub() Loaded.LoadRecipe(Folder & "\Missing.RC5"))
            Assert.Equal({"Error while loading Recipe"}, Titles)
            Assert.Equal(2, Loaded.TotalTime)
            ' A file cut inside a record keeps the records before the cut.
            File.WriteAllLines(FileName, File.ReadAllLines(FileName).Take(9 + 4))
            Titles = MessageBoxesWhile(Sub() Loaded.LoadRecipe(FileName))
            Assert.Equal({"Error while loading Recipe"}, Titles)
            Assert.Equal(1, Loaded.TotalTime)
            Assert.Empty(Loaded.BuzzerPoints)
        Finally
            Directory.Delete(Folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub Play_TimeActionAndFollowUp_TemperatureActionWaitsForTurningPoint_FinishWaitsForActions()
        Dim Recipe As New clsRecipe_by_RoR(Path.GetTempPath)
        For i As Integer = 0 To 9
            Recipe.RecipeLines.Add(New clsRecipe_by_RoR.clsRecipeLine With {.Index = i, .AirTempSetp = 150 + i})
        Next
        Recipe.RecipeActions.Add(New clsRecipe_by_RoR.clsRecipeAction With {.TriggerType = clsRecipe_by_RoR.clsRecipeAction.tTRIGGERTYPE.Time,
                                 .TriggerParameter = 3, .ActionType = tRoasterCommands.Intake_Open, .ActionDuration = 2})
        Recipe.RecipeActions.Add(New clsRecipe_by_RoR.clsRecipeAction With {.TriggerType = clsRecipe_by_RoR.clsRecipeAction.tTRIGGERTYPE.BeanTemperature,
                                 .TriggerParameter = 150, .ActionType = tRoasterCommands.Discharge_Open, .ActionDuration = -1})
        Dim Fired As New List(Of String)
        Dim Setpoints As New List(Of Integer)
        Dim Finished As Integer = 0
        Dim Tick As Integer = 0
        AddHandler Recipe.RecipeActionRequested, Sub(RA) Fired.Add(Tick & ":" & RA.ActionType.ToString)
        AddHandler Recipe.SetpointChange, Sub(Air, Fan, Drum, Power) Setpoints.Add(Air)
        AddHandler Recipe.RecipeFinished, Sub() Finished = Tick

        Recipe.CurrentState = clsRecipe_by_RoR.STATES.PLAY
        Assert.Equal({150}, Setpoints)
        ' The bean is hot from the start, but the rate of rise stays 0: no turning point.
        For Tick = 1 To 12
            Recipe.TmrTick_1s(0, 0, 0, 0, 0, 0, 200, 0)
        Next
        Assert.Equal({"3:Intake_Open", "5:Intake_Close"}, Fired)
        Assert.Equal(Enumerable.Range(150, 9), Setpoints)
        Assert.Equal(0, Finished)
        Assert.Equal(clsRecipe_by_RoR.STATES.PLAY, Recipe.CurrentState)
        ' Past 20 s a rising bean gives the turning point; on the next tick the last action fires
        ' and play ends.
        For Tick = 13 To 22
            Recipe.TmrTick_1s(0, 0, 0, 0, 0, 0, 200, 1)
        Next
        Assert.Equal("22:Discharge_Open", Fired.Last)
        Assert.Equal(22, Finished)
        Assert.Equal(clsRecipe_by_RoR.STATES.STOPPED, Recipe.CurrentState)
        Assert.Empty(Recipe.BuzzerPoints)
    End Sub

    <Fact>
    Public Sub Record_TurningPointAndCrackMarkers_PlayCountsCracksWithoutMarkers()
        Dim Recipe As New clsRecipe_by_RoR(Path.GetTempPath)
        Dim TurningPoints As Integer = 0
        AddHandler Recipe.TurningPointFound, Sub() TurningPoints += 1
        Recipe.CurrentState = clsRecipe_by_RoR.STATES.RECORDING
        For Tick As Integer = 1 To 30
            Recipe.TmrTick_1s(180, 105, 54, 51, 0, 170, 120, If(Tick >= 22, 1, -2))
            If Tick = 24 Or Tick = 26 Or Tick = 27 Or Tick = 29 Then Recipe.RegisterCrack()
        Next
        Recipe.CurrentState = clsRecipe_by_RoR.STATES.STOPPED
        Assert.Equal(1, TurningPoints)
        Assert.Equal({"22:IDENTIFIER_TP", "24:IDENTIFIER_CR1", "26:IDENTIFIER_CR2", "27:IDENTIFIER_CR3", "29:IDENTIFIER_CR3"},
                     Recipe.BuzzerPoints.Cast(Of clsRecipe_by_RoR.clsBuzzerPoint).Select(Function(BP) BP.Position & ":" & BP.Identifier.ToString))
        Assert.Equal(6, Recipe.DevelopingTime)

        Dim Buzzers As Integer = 0
        AddHandler Recipe.BuzzerRequested, Sub() Buzzers += 1
        Recipe.CurrentState = clsRecipe_by_RoR.STATES.PLAY
        Assert.Equal(0, Recipe.DevelopingTime)
        For Tick As Integer = 1 To 25
            Recipe.TmrTick_1s(0, 0, 0, 0, 0, 0, 0, 1)
        Next
        Recipe.RegisterCrack()
        Assert.Equal(2, TurningPoints)
        Assert.Equal(2, Buzzers)
        Assert.Equal(5, Recipe.BuzzerPoints.Count)
        Assert.Equal(1, Recipe.NrOfRegisteredCracks)
    End Sub

End Class
