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
    Private Shared Function WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Double = 10) As Boolean
        Dim Until As Date = Now.AddSeconds(Seconds)
        Do Until Condition() OrElse Now > Until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return Condition()
    End Function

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

    ''' <summary>
    ''' A Server in Simulation on a free port, and the Client's main window connected to it with the
    ''' editor on the screen's right-hand half. The editor is made first, as the screen's own
    ''' controls are, so that its jobs are listed before the realtime client starts.
    ''' </summary>
    Private Shared Function StartWithEditor(ByVal Editor As Func(Of Control), ByRef Srv As Server.frmMain, ByRef Main As Client.frmMain) As Control
        ServerHarness.ConfigureRoasters({LogServices.Common.tCpuType.S7_1200})
        Dim Free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Free.Start()
        Dim Port As String = CStr(CType(Free.LocalEndpoint, Net.IPEndPoint).Port)
        Free.Stop()
        SaveSetting("MeltavikLogServerV5", "Settings", "RealtimeServerPort", Port)
        SaveSetting("MeltavikLogClientV5", "Settings", "RealtimeServerPort", Port)
        Srv = ServerHarness.StartBehindLicence()
        Srv.Mode_Simu.PerformClick()
        NewRecipePath()
        Client.GlobalsCommon.RealtimeClient = New clsRealtimeClient
        Dim E As Control = Editor()
        Main = New Client.frmMain
        Main.Show()
        Dim Screen As usrProcTrendRecipe = Main.Controls.OfType(Of usrProcTrendRecipe).Single
        Screen.SC_Settings.Panel2Collapsed = False
        Screen.SC_Settings.SplitterDistance = 10
        E.Dock = DockStyle.Fill
        Screen.SC_Settings.Panel2.Controls.Add(E)
        Assert.True(WaitFor(Function() Screen.Device_is_Online), "online")
        Return E
    End Function

    Private Shared Sub StopAll(ByVal Srv As Server.frmMain, ByVal Main As Client.frmMain)
        If Main IsNot Nothing Then Main.Close() : Main.Dispose()
        If Srv IsNot Nothing Then ServerHarness.Stop_(Srv)
        DeleteSetting("MeltavikLogClientV5", "Settings", "RealtimeServerPort")
        DeleteSetting("MeltavikLogServerV5", "Settings", "RealtimeServerPort")
    End Sub

    Private Shared Function Tag(ByVal Nr As Integer) As String
        Return CStr(Server.frmMain.DLL_TAGS(0, Nr).CurrentValue)
    End Function

    <Fact>
    Public Sub AirEditor_RecordsTheSetpoints_SavesLoads_PlaysThemBack()
        Dim Srv As Server.frmMain = Nothing, Main As Client.frmMain = Nothing
        Try
            Dim Ed As usrRecipeEditor_Air = StartWithEditor(Function() New usrRecipeEditor_Air, Srv, Main)
            Ed.Tmr_1s.Interval = 250
            Server.frmMain.DLL_TAGS(0, 58).NewValue = "150"
            Server.frmMain.DLL_TAGS(0, 62).NewValue = "50"
            Assert.True(WaitFor(Function() Tag(58) = "150"), "t58 " & Tag(58))
            WaitFor(Function() False, 1)
            Ed.TB_Name.Text = "AirJob"
            Ed.BT_Rec.PerformClick()
            WaitFor(Function() False, 1.5)
            Server.frmMain.DLL_TAGS(0, 58).NewValue = "170"
            Assert.True(WaitFor(Function() Ed.CurrentRecipe.RecipeLines.Count = 3), "lines " & Ed.CurrentRecipe.RecipeLines.Count & " t58=" & Tag(58) & " state " & Ed.CurrentRecipe.CurrentState.ToString)
            WaitFor(Function() False, 2)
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

            ' Loading sets the roaster to the first line; then the operator changes the temperature.
            WaitFor(Function() False, 1)
            Server.frmMain.DLL_TAGS(0, 58).NewValue = "100"
            Assert.True(WaitFor(Function() Tag(58) = "100"), "t100 " & Tag(58))
            Dim Seen As New List(Of String)
            Ed.BT_Play.PerformClick()
            Assert.True(WaitFor(Function()
                                    If Seen.Count = 0 OrElse Seen.Last <> Tag(58) Then Seen.Add(Tag(58))
                                    Return Ed.CurrentRecipe.CurrentState = clsRecipe_by_air.STATES.STOPPED And Seen.Count >= 3
                                End Function), "play " & String.Join(",", Seen) & " " & Ed.CurrentRecipe.CurrentState.ToString)
            ' The first line's setpoints at the start, the next line's later, and at the finish
            ' the first line's again.
            Assert.Equal({"100", "150", "170"}, Seen.Take(3))
            Assert.True(WaitFor(Function() Tag(58) = "150"), "end " & Tag(58))
        Finally
            StopAll(Srv, Main)
        End Try
    End Sub

End Class
