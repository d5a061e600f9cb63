Imports System.IO
Imports Client
Imports LogServices.RealtimeData
Imports Xunit

''' <summary>
''' C8 and C9: the air (.RC3) and bean (.RC2) recipe editors on the Client's screen, against a Server
''' taken behind its licence check in Simulation; then the rules of clsRecipe_by_air and
''' clsRecipe_by_bean.
''' </summary>
Public Class ClientRecipeAirBeanTests
    Private Shared Function NewRecipePath() As String
        RecipePath = Path.Combine(Path.GetTempPath, "Recipes" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(RecipePath)
        Return RecipePath
    End Function

    ''' <summary>Answers every message box and notes its title.</summary>
    Private Shared Function AnswerMessageBoxes(ByVal Titles As List(Of String)) As Windows.Forms.Timer
        Dim Answer As New Windows.Forms.Timer With {.Interval = 100, .Enabled = True}
        AddHandler Answer.Tick, Sub()
                                    For Each Frm As Form In Application.OpenForms.Cast(Of Form).ToList
                                        If Frm.GetType.Name.Contains("MessageBox") Then Titles.Add(Frm.Text) : Frm.Close()
                                    Next
                                End Sub
        Return Answer
    End Function

    Private Shared Dialogs As New List(Of String), Answer As Windows.Forms.Timer

    ''' <summary>
    ''' A Server in Simulation on a free port, and the Client's main window connected to it with the
    ''' editor on the screen's right-hand half. The editor is made first, as the screen's own
    ''' controls are, so that its jobs are listed before the realtime client starts.
    ''' </summary>
    Private Shared Function StartWithEditor(ByVal Editor As Func(Of usrProcTrendRecipe, Control), ByRef Srv As Server.frmMain, ByRef Main As Client.frmMain) As Control
        Dialogs.Clear()
        Answer = AnswerMessageBoxes(Dialogs)
        ServerHarness.ConfigureRoasters({LogServices.Common.tCpuType.S7_1200})
        Dim Port As String = CStr(FreeLoopbackPort())
        SaveSetting("MeltavikLogServerV5", "Settings", "RealtimeServerPort", Port)
        SaveSetting("MeltavikLogClientV5", "Settings", "RealtimeServerPort", Port)
        Srv = ServerHarness.StartBehindLicence()
        Srv.Mode_Simu.PerformClick()
        NewRecipePath()
        Client.GlobalsCommon.RealtimeClient = New clsRealtimeClient
        Main = New Client.frmMain
        Main.Show()
        Dim Screen As usrProcTrendRecipe = Main.Controls.OfType(Of usrProcTrendRecipe).Single
        Dim E As Control = Editor(Screen)
        Screen.TC_Recipes.SelectedTab = E.Parent
        Assert.True(PumpUntil(Function() Screen.Device_is_Online))
        Return E
    End Function

    Private Shared Sub StopAll(ByVal Srv As Server.frmMain, ByVal Main As Client.frmMain)
        Answer.Dispose()
        If Main IsNot Nothing Then Main.Close() : Main.Dispose()
        If Srv IsNot Nothing Then ServerHarness.Stop_(Srv)
        DeleteSetting("MeltavikLogClientV5", "Settings", "RealtimeServerPort")
        DeleteSetting("MeltavikLogServerV5", "Settings", "RealtimeServerPort")
        Directory.Delete(RecipePath, True)
    End Sub

    Private Shared Function Tag(ByVal Nr As Integer) As String
        Return CStr(Server.frmMain.DLL_TAGS(0, Nr).CurrentValue)
    End Function

    <Fact>
    Public Sub AirEditor_RecordsTheSetpoints_SavesLoads_PlaysThemBack()
        Dim Srv As Server.frmMain = Nothing, Main As Client.frmMain = Nothing
        Try
            Dim Ed As usrRecipeEditor_Air = StartWithEditor(Function(S) S.RecipeEditor_Air, Srv, Main)
            ' Simulated without a PLC, as a start with simulation=true: tag 77 holds no value (-999).
            Server.frmConnect_Simatic1.Disconnect()
            Server.frmMain.DLL_TAGS(0, 77).CurrentValue = -999
            ' A recorded second every quarter of a second, for a short take.
            Ed.Tmr_1s.Interval = 250
            Server.frmMain.DLL_TAGS(0, 58).NewValue = "150"
            Server.frmMain.DLL_TAGS(0, 62).NewValue = "50"
            Assert.True(PumpUntil(Function() Tag(58) = "150"))
            PumpUntil(Function() False, 1)
            Ed.TB_Name.Text = "AirJob"
            Ed.BT_Rec.PerformClick()
            PumpUntil(Function() False, 1.5)
            Server.frmMain.DLL_TAGS(0, 58).NewValue = "170"
            Assert.True(PumpUntil(Function() Ed.CurrentRecipe.RecipeLines.Count = 3))
            PumpUntil(Function() False, 2)
            Ed.BT_Stop.PerformClick()
            Assert.True(File.Exists(Path.Combine(RecipePath, "AirJob.RC3")))
            Assert.Contains("AirJob", Ed.CB_Recipes.Items.Cast(Of String))

            Ed.BT_New.PerformClick()
            Assert.Empty(Ed.CurrentRecipe.RecipeLines)
            Ed.CB_Recipes.SelectedItem = "AirJob"
            Ed.BT_Load.PerformClick()
            Dim Lines = Ed.CurrentRecipe.RecipeLines.Cast(Of clsRecipe_by_air.RecipeLine).ToList
            Assert.Equal({150.0!, 150, 170}, Lines.Select(Function(L) L.Temperature))
            Assert.All(Lines, Sub(L) Assert.Equal(50.0!, L.DrumSpeed))
            ' Tag 77 read no value (-999): no roaster command is played back.
            Assert.All(Lines, Sub(L) Assert.Equal(-999.0!, L.RoasterCommand))
            Server.My.MyProject.Forms.frmRoasterCommands.RoasterCommandAsInteger = 0

            ' Loading sets the roaster to the first line; then the operator changes the temperature.
            PumpUntil(Function() False, 1)
            Server.frmMain.DLL_TAGS(0, 58).NewValue = "100"
            Assert.True(PumpUntil(Function() Tag(58) = "100"))
            Dim Seen As New List(Of String)
            Ed.BT_Play.PerformClick()
            Assert.True(PumpUntil(Function()
                                    If Seen.Count = 0 OrElse Seen.Last <> Tag(58) Then Seen.Add(Tag(58))
                                    Return Ed.CurrentRecipe.CurrentState = clsRecipe_by_air.STATES.STOPPED And Seen.Count >= 3
                                End Function))
            ' The operator's 100 gives way to the recorded 150, then 170; at the finish the first
            ' line's again.
            Assert.Equal({"100", "150", "170"}, Seen.Take(3))
            Assert.Equal(0, Server.My.MyProject.Forms.frmRoasterCommands.RoasterCommandAsInteger)
            Assert.True(PumpUntil(Function() Tag(58) = "150"))
            Assert.Empty(Dialogs)
        Finally
            StopAll(Srv, Main)
        End Try
    End Sub

    Private Shared Function Center(ByVal P As clsRecipe_by_bean.CurvePoint) As Point
        Return New Point(P.ImagePosition.X + P.ImagePosition.Width \ 2, P.ImagePosition.Y + P.ImagePosition.Height \ 2)
    End Function

    ''' <summary>The mouse on the curve's picture box, as Windows Forms raises it.</summary>
    Private Shared Sub Mouse(ByVal PB As PictureBox, ByVal Button As MouseButtons, ByVal Down As Point, ByVal Up As Point)
        ServerHarness.CallPrivate(PB, "OnMouseDown", New MouseEventArgs(Button, 1, Down.X, Down.Y, 0))
        ServerHarness.CallPrivate(PB, "OnMouseMove", New MouseEventArgs(Button, 0, Up.X, Up.Y, 0))
        ServerHarness.CallPrivate(PB, "OnMouseUp", New MouseEventArgs(Button, 1, Up.X, Up.Y, 0))
        PB.Refresh()
    End Sub

    <Fact>
    Public Sub BeanEditor_PointsMovedAndAdded_SavedLoaded_PlayWritesTheInterpolatedSetpoint()
        Dim Srv As Server.frmMain = Nothing, Main As Client.frmMain = Nothing
        Try
            Dim Ed As usrRecipeEditor_Bean = StartWithEditor(Function(S) S.RecipeEditor_Bean, Srv, Main)
            Dim Points As Func(Of List(Of clsRecipe_by_bean.CurvePoint)) = Function() Ed.CurrentRecipe.CurvePoints.Cast(Of clsRecipe_by_bean.CurvePoint).ToList
            ' Stopped, the roaster gets the first point's temperature.
            Assert.True(PumpUntil(Function() Tag(58) = "30"))
            Ed.PB_Curve.Refresh()
            ' The point at (0.6, 70) dragged 20 px up.
            Dim P As clsRecipe_by_bean.CurvePoint = Points()(2)
            Mouse(Ed.PB_Curve, MouseButtons.Left, Center(P), Center(P) - New Size(0, 20))
            Assert.InRange(P.Temperature, 70 + 19 * clsRecipe_by_bean.CurvePoint.PixelTo_Y, 70 + 21 * clsRecipe_by_bean.CurvePoint.PixelTo_Y)
            ' A click on the curve between the first two points adds one there; the right button
            ' makes it a buzzer point.
            Dim At As New Point((Center(Points()(0)).X + Center(Points()(1)).X) \ 2, Center(Points()(0)).Y)
            Mouse(Ed.PB_Curve, MouseButtons.Left, At, At)
            Assert.Equal(5, Points.Invoke.Count)
            Assert.InRange(Points()(1).X_Position, 0.14!, 0.16!)
            Assert.Equal(30.0!, Points()(1).Temperature)
            Mouse(Ed.PB_Curve, MouseButtons.Right, At, At)
            Assert.True(Points()(1).attrib_BuzzerPoint)

            ' The length is the recipe's own (the editor offers none): 8 s for the test.
            Ed.CurrentRecipe.X_axis_Max = 8
            Ed.TB_Name.Text = "BeanJob"
            Ed.BT_Save.PerformClick()
            Assert.True(File.Exists(Path.Combine(RecipePath, "BeanJob.RC2")))
            Dim Saved = Points.Invoke.Select(Function(C) Tuple.Create(Math.Round(C.X_Position, 3), Math.Round(C.Temperature, 3), C.attrib_BuzzerPoint)).ToList
            Ed.BT_New.PerformClick()
            Assert.Equal(4, Points.Invoke.Count)
            ' The axis reaches the highest setpoint: a new recipe ends at its 180 degrees.
            Assert.Equal(180.0!, Points.Invoke.Last.Temperature)
            Ed.CB_Recipes.SelectedItem = "BeanJob"
            Ed.BT_Load.PerformClick()
            Assert.Equal(8.0!, Ed.CurrentRecipe.X_axis_Max)
            Assert.Equal(Saved, Points.Invoke.Select(Function(C) Tuple.Create(Math.Round(C.X_Position, 3), Math.Round(C.Temperature, 3), C.attrib_BuzzerPoint)))

            Dim Buzzers As Integer
            AddHandler Ed.CurrentRecipe.BuzzerRequested, Sub() Buzzers += 1
            Dim Seen As New List(Of Integer)
            Ed.BT_Play.PerformClick()
            Assert.True(PumpUntil(Function()
                                    Seen.Add(CInt(Tag(58)))
                                    Return Ed.CurrentRecipe.CurrentState = clsRecipe_by_bean.STATES.STOPPED
                                End Function, 15))
            ' Past the dragged point towards the end point's 180, then the start point's again.
            Assert.InRange(Seen.Max, CInt(Saved(3).Item2) + 10, 180)
            Assert.Equal(2, Buzzers)
            Assert.True(PumpUntil(Function() Tag(58) = "30"))
            Assert.Empty(Dialogs)
        Finally
            StopAll(Srv, Main)
        End Try
    End Sub

    <Fact>
    Public Sub AirRecipe_FileRoundTrip_NoNameNotSaved_ShortFileAndMissingFolderAnswered()
        NewRecipePath()
        Dim Titles As New List(Of String)
        Dim Answer As Windows.Forms.Timer = AnswerMessageBoxes(Titles)
        Try
            Dim R As New clsRecipe_by_air(RecipePath)
            R.AppendLine(0, 150.4, 80, 50, 5, 0)
            R.AppendLine(30, 72.5, 81, 51, 6, 5)
            R.BuzzerPoints.Add(New clsRecipe_by_air.BuzzerPoint With {.Position = 20})
            R.SaveRecipe()
            Assert.Empty(Directory.GetFiles(RecipePath))
            R.RecipeName = "Rt"
            R.SaveRecipe()
            Dim L As New clsRecipe_by_air(RecipePath)
            L.LoadRecipe(Path.Combine(RecipePath, "Rt.RC3"))
            ' Whole numbers, halves to even; the buzzer point comes back as one.
            Dim Lines = L.RecipeLines.Cast(Of clsRecipe_by_air.RecipeLine).ToList
            Assert.Equal({0, 30}, Lines.Select(Function(X) X.Duration))
            Assert.Equal({150.0!, 72}, Lines.Select(Function(X) X.Temperature))
            Assert.Equal({80.0!, 81}, Lines.Select(Function(X) X.FanSpeed_or_DrumPressure))
            Assert.Equal({0.0!, 5}, Lines.Select(Function(X) X.RoasterCommand))
            Assert.Equal(20, CType(L.BuzzerPoints.Cast(Of clsRecipe_by_air.BuzzerPoint).Single, clsRecipe_by_air.BuzzerPoint).Position)

            File.WriteAllLines(Path.Combine(RecipePath, "Short.RC3"), {"0", "150", "80", "50", "5"})
            L.LoadRecipe(Path.Combine(RecipePath, "Short.RC3"))
            Assert.Empty(L.RecipeLines)
            Dim Nowhere As New clsRecipe_by_air(Path.Combine(RecipePath, "missing")) With {.RecipeName = "X"}
            Nowhere.SaveRecipe()
            Assert.Equal({"Error while loading Recipe", "Error while saving Recipe"}, Titles)
        Finally
            Answer.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub AirEditor_ConvertsOldRcpFilesWhenItStarts_AMalformedOneEndsTheConversion()
        NewRecipePath()
        Client.GlobalsCommon.RealtimeClient = New clsRealtimeClient
        Dim Titles As New List(Of String)
        Dim Answer As Windows.Forms.Timer = AnswerMessageBoxes(Titles)
        ' Pairs of duration and temperature; a negative temperature is a buzzer point.
        File.WriteAllLines(Path.Combine(RecipePath, "Old.v2.RCP"), {"0", "100", "60", "120", "30", "-1", "60", "140"})
        Try
            Using Ed As New usrRecipeEditor_Air
                Assert.False(File.Exists(Path.Combine(RecipePath, "Old.v2.RCP")))
                Assert.True(File.Exists(Path.Combine(RecipePath, "RCP_BACKUP", "Old.v2.RCP")))
                Assert.Equal({"Old"}, Ed.CB_Recipes.Items.Cast(Of String))
                Assert.Equal("Old", Ed.TB_Name.Text)
                Dim L As New clsRecipe_by_air(RecipePath)
                L.LoadRecipe(Path.Combine(RecipePath, "Old.RC3"))
                Dim Lines = L.RecipeLines.Cast(Of clsRecipe_by_air.RecipeLine).ToList
                Assert.Equal({100.0!, 120, 140}, Lines.Select(Function(X) X.Temperature))
                Assert.All(Lines, Sub(X) Assert.Equal({50.0!, 50, 0}, {X.FanSpeed_or_DrumPressure, X.DrumSpeed, X.PowerSetp}))
                Assert.Equal(30, CType(L.BuzzerPoints(0), clsRecipe_by_air.BuzzerPoint).Position)
            End Using
            File.WriteAllLines(Path.Combine(RecipePath, "Bad.RCP"), {"0", "100", "60"})
            Using Ed As New usrRecipeEditor_Air
                Assert.Equal({"Converting .RCP recipes"}, Titles)
                Assert.True(File.Exists(Path.Combine(RecipePath, "Bad.RCP")))
            End Using
        Finally
            Answer.Dispose()
            ' The bad file stays open: later Client starts get a folder without it.
            NewRecipePath()
        End Try
    End Sub

    <Fact>
    Public Sub AirRecipe_RecordsALinePerChange_PlaysEachLineOnce_PauseHolds_BuzzerOnce_FinishGoesBackToTheFirstLine()
        Dim R As New clsRecipe_by_air(NewRecipePath())
        R.TmrTick_1s(1, 100, 80, 50, 5, 0)
        R.CurrentState = clsRecipe_by_air.STATES.RECORDING
        For Each T As Integer In {100, 100, 100, 120, 120, 120}
            R.TmrTick_1s(1, T, 80, 50, 5, If(T = 120, 5, 0))
        Next
        R.CurrentState = clsRecipe_by_air.STATES.STOPPED
        ' The second in which the change is seen still counts for the old line.
        Dim Lines = R.RecipeLines.Cast(Of clsRecipe_by_air.RecipeLine).ToList
        Assert.Equal({0, 4, 2}, Lines.Select(Function(X) X.Duration))
        Assert.Equal({100.0!, 100, 120}, Lines.Select(Function(X) X.Temperature))
        Assert.Equal(5.0!, Lines(2).RoasterCommand)

        R.BuzzerPoints.Add(New clsRecipe_by_air.BuzzerPoint With {.Position = 1})
        Dim Sent As New List(Of String), Buzzers, Finished As Integer
        AddHandler R.SetpointChange, Sub(T, F, D, P, C) Sent.Add(T & "/" & C)
        AddHandler R.BuzzerRequested, Sub() Buzzers += 1
        AddHandler R.RecipeFinished, Sub() Finished += 1
        R.CurrentState = clsRecipe_by_air.STATES.PLAY
        For I As Integer = 1 To 5
            R.TmrTick_1s(1, 0, 0, 0, 0, 0)
        Next
        Assert.Equal({"100/0", "100/0", "120/5"}, Sent)
        Assert.Equal(1, Buzzers)
        R.CurrentState = clsRecipe_by_air.STATES.PAUSE
        R.TmrTick_1s(1, 0, 0, 0, 0, 0)
        Assert.Equal(5, R.ElapsedTime)
        Assert.Equal(0, Finished)
        R.CurrentState = clsRecipe_by_air.STATES.PLAY
        R.TmrTick_1s(1, 0, 0, 0, 0, 0)
        Assert.Equal(1, Finished)
        Assert.Equal(1, Buzzers)
        Assert.Equal("100/0", Sent.Last)
        Assert.Equal(clsRecipe_by_air.STATES.STOPPED, R.CurrentState)
        ' Stopped in line 1 and played again, line 1 is sent again.
        R.CurrentState = clsRecipe_by_air.STATES.PLAY
        R.TmrTick_1s(1, 0, 0, 0, 0, 0)
        R.CurrentState = clsRecipe_by_air.STATES.STOPPED
        Sent.Clear()
        R.CurrentState = clsRecipe_by_air.STATES.PLAY
        R.TmrTick_1s(1, 0, 0, 0, 0, 0)
        Assert.Equal({"100/0", "100/0"}, Sent)
    End Sub

    <Fact>
    Public Sub BeanRecipe_FileRoundTrip_OutOfRangeTemperatureDropped_ShortFileAnswered()
        NewRecipePath()
        Dim Titles As New List(Of String)
        Dim Answer As Windows.Forms.Timer = AnswerMessageBoxes(Titles)
        Try
            Dim R As New clsRecipe_by_bean(RecipePath) With {.X_axis_Max = 600}
            R.SaveRecipe()
            Assert.Empty(Directory.GetFiles(RecipePath))
            R.RecipeName = "B1"
            R.SaveRecipe()
            Assert.Equal({"600", "0", "30000", "0", "300", "30000", "0", "600", "70000", "0"}, File.ReadAllLines(Path.Combine(RecipePath, "B1.RC2")).Take(10))
            Dim L As New clsRecipe_by_bean(RecipePath)
            L.LoadRecipe(Path.Combine(RecipePath, "B1.RC2"))
            Dim Points = L.CurvePoints.Cast(Of clsRecipe_by_bean.CurvePoint).ToList
            Assert.Equal(600.0!, L.X_axis_Max)
            Assert.Equal({0.0!, 0.3!, 0.6!, 1}, Points.Select(Function(P) P.X_Position))
            Assert.Equal({False, False, False, True}, Points.Select(Function(P) P.attrib_BuzzerPoint))
            Assert.Equal(clsRecipe_by_bean.POINT_ATTRIBUTES.STARTPOINT, Points.First.PointAttribute)
            Assert.Equal(clsRecipe_by_bean.POINT_ATTRIBUTES.ENDPOINT, Points.Last.PointAttribute)

            ' 300 degrees lies above the axis (0 to T_Max_Setp): the point keeps 0. The file ends inside a point.
            File.WriteAllLines(Path.Combine(RecipePath, "Short.RC2"), {"1200", "0", "20000", "0", "500", "300000", "-1", "1000"})
            L.LoadRecipe(Path.Combine(RecipePath, "Short.RC2"))
            Points = L.CurvePoints.Cast(Of clsRecipe_by_bean.CurvePoint).ToList
            Assert.Equal({20.0!, 0}, Points.Select(Function(P) P.Temperature))
            Assert.True(Points(1).attrib_BuzzerPoint)
            Assert.Equal({"Error while loading Recipe"}, Titles)
        Finally
            Answer.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub BeanRecipe_Interpolation_BuzzerPointsOncePerRun_EndPointAtTheFinish()
        Dim R As New clsRecipe_by_bean(NewRecipePath())
        ' Between (0.3, 30) and (0.6, 70); the last point's own time and outside 0..1 give -1.
        Assert.Equal(50, R.InterpolateSetpoint(0.45), 3)
        Assert.Equal(30.0!, R.InterpolateSetpoint(0.3))
        Assert.Equal({-1.0!, -1, -1}, {R.InterpolateSetpoint(1), R.InterpolateSetpoint(-0.1), R.InterpolateSetpoint(1.1)})
        Dim Changes As New List(Of Integer), Buzzers, Finished As Integer
        AddHandler R.TemperatureChange, Sub(T) Changes.Add(T)
        AddHandler R.BuzzerRequested, Sub() Buzzers += 1
        AddHandler R.RecipeFinished, Sub() Finished += 1
        ' A new recipe is stopped: its first tick gives the first point's temperature.
        R.TmrTick()
        Assert.Equal({30}, Changes)
        Assert.Equal(0, Finished)

        R.AddCurvePoint(New clsRecipe_by_bean.CurvePoint(clsRecipe_by_bean.POINT_ATTRIBUTES.MIDDLEPOINT, 0.2, 30, True))
        Assert.False(R.CheckBuzzerAttribute(0.1))
        Assert.True(R.CheckBuzzerAttribute(0.25))
        Assert.False(R.CheckBuzzerAttribute(0.5))
        Assert.False(R.CheckBuzzerAttribute(0.99))
        ' The end point's buzzer sounds at the finish; the run's end re-arms both.
        R.X_axis_Max = 0.2
        R.CurrentState = clsRecipe_by_bean.STATES.PLAY
        Threading.Thread.Sleep(300)
        R.TmrTick()
        Assert.Equal(1, Buzzers)
        Assert.Equal(1, Finished)
        Assert.Equal(clsRecipe_by_bean.STATES.STOPPED, R.CurrentState)
        Assert.All(R.CurvePoints.Cast(Of clsRecipe_by_bean.CurvePoint), Sub(P) Assert.False(P.BuzzerFired))
        R.CurvePoints.RemoveRange(1, 3)
        Assert.Equal(-1.0!, R.InterpolateSetpoint(0.5))
    End Sub

End Class
