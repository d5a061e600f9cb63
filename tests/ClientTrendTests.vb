Imports System.IO
Imports System.Text.RegularExpressions
Imports Client
Imports LogServices
Imports Xunit

''' <summary>
''' C4 process layout and C5 trend viewer on the Client's screen, against the Server behind the
''' licence in Simulation (roaster 1's link disconnected, so SimulationCurve feeds it and it logs),
''' or on rows written into the installed database as the Server writes them.
''' </summary>
Public Class ClientTrendTests

    ''' <summary>A free port, in the Client's settings.</summary>
    Private Shared Function FreePort() As String
        FreePort = CStr(FreeLoopbackPort())
        SaveSetting("MeltavikLogClientV5", "Settings", "RealtimeServerPort", FreePort)
    End Function

    ''' <summary>
    ''' The Server behind the licence on a free port, in Simulation with roaster 1's link
    ''' disconnected; the trenders of earlier Servers are dropped.
    ''' </summary>
    Private Shared Function StartServer() As Server.frmMain
        Trender.colTrenders.Clear()
        SaveSetting("MeltavikLogServerV5", "Settings", "RealtimeServerPort", FreePort())
        ServerHarness.ConfigureRoasters({Common.tCpuType.S7_1200})
        StartServer = ServerHarness.StartBehindLicence()
        StartServer.Mode_Simu.PerformClick()
        Server.frmConnect_Simatic1.Disconnect()
    End Function

    Private Shared Sub StopServer(ByVal Srv As Server.frmMain)
        DeleteSetting("MeltavikLogServerV5", "Settings", "RealtimeServerPort")
        ServerHarness.Stop_(Srv)
    End Sub

    ''' <summary>
    ''' The shipped database with roaster 1 in a folder of the test's own, as the Server installs
    ''' it, SQL run on it, and a Client port that nobody listens on.
    ''' </summary>
    Private Shared Sub NewDatabase(ByVal Sql As String)
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "ClientTrend" & Guid.NewGuid.ToString("N")) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(Folder)
        File.Copy(Path.Combine(Path.GetDirectoryName(GetType(Server.frmMain).Assembly.Location), DatabaseDefs.DbFile), Folder & DatabaseDefs.DbFile)
        DatabaseDefs.DbDstFolder = Folder
        Using Con As New System.Data.SQLite.SQLiteConnection("Data Source=" & Folder & DatabaseDefs.DbFile), Cmd As System.Data.SQLite.SQLiteCommand = Con.CreateCommand
            Con.Open()
            Cmd.CommandText = "INSERT INTO devices VALUES(1, 'Coffee1.simatic', 'Roaster 1', 0);" & Sql
            Cmd.ExecuteNonQuery()
        End Using
        FreePort()
    End Sub

    ''' <summary>Rows as the Server's clsDataLogger writes them (time as clsSortableTime, device 1).</summary>
    Private Shared Function TrendRows(ByVal ID As Integer, ByVal Times As IEnumerable(Of Date), ByVal Value As Func(Of Integer, Double)) As String
        TrendRows = ""
        For N As Integer = 0 To Times.Count - 1
            TrendRows &= "INSERT INTO trenddata(time,device_id,id,value) values (" & New clsSortableTime(Times(N), "").ToString & ",1," & ID & "," & Value(N).ToString("F2", Globalization.CultureInfo.InvariantCulture) & ");"
        Next
    End Function

    Private Shared CurrentMain As Form

    ''' <summary>The Client's main window, with a realtime client of its own.</summary>
    Private Shared Function StartClient() As Client.frmMain
        GlobalsCommon.RealtimeClient = New RealtimeData.clsRealtimeClient
        StartClient = New Client.frmMain
        CurrentMain = StartClient
        StartClient.Show()
        PumpUntil(Function() False, 1)
    End Function

    Private Shared Function Find(Of T As Control)(ByVal Parent As Control, ByVal Name As String) As T
        Return CType(Parent.Controls.Find(Name, True).Single, T)
    End Function

    Private Shared Sub Mouse(ByVal Target As Control, ByVal Kind As String, ByVal Button As MouseButtons, ByVal X As Integer, ByVal Y As Integer)
        GetType(Control).GetMethod("OnMouse" & Kind, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Target, {New MouseEventArgs(Button, 1, X, Y, 0)})
    End Sub

    ''' <summary>
    ''' Notes each window that opens besides the Client's main window and the Server's own (a
    ''' message box with its text) and answers it with Answer, which returns False for one it
    ''' leaves: that one is closed, so that no test hangs.
    ''' </summary>
    Private Shared Function Answering(ByVal Noted As List(Of String), ByVal Answer As Func(Of Form, Boolean)) As Timer
        Dim Tmr As New Timer With {.Interval = 300, .Enabled = True}
        AddHandler Tmr.Tick, Sub()
                                 For Each Frm As Form In Application.OpenForms.Cast(Of Form).ToList
                                     If Frm IsNot CurrentMain And Frm.Visible And Frm.GetType.Assembly IsNot GetType(Server.frmMain).Assembly And Not Frm.GetType.Name.Contains("Balloon") Then
                                         Noted.Add(Frm.GetType.Name & ": " & If(Frm.GetType.Name.Contains("MessageBox"), CStr(ServerHarness.GetPrivate(Frm, "msgbox_text")), Frm.Text))
                                         If Not Answer(Frm) Then Frm.Close()
                                     End If
                                 Next
                             End Sub
        Return Tmr
    End Function

    Private Shared Function TrendOf(ByVal Main As Client.frmMain) As usrTrendMod_Paneled
        Return Find(Of usrTrendMod_Paneled)(Main, "TrendMod")
    End Function

    Private Shared Function Ids(ByVal Labels As ArrayList) As IEnumerable(Of Integer)
        Return Labels.Cast(Of clsTempIndicator).Select(Function(L) L.Measurement_ID)
    End Function

    ''' <summary>Opens the pen list and checks the pen of trenddef ID; its pen.</summary>
    Private Shared Function ChoosePen(ByVal Trend As usrTrendMod_Paneled, ByVal ID As Integer) As clsTrendPen
        If Trend.TrModPenPanel.LB_Pens.CheckedItems.Count = 0 Then Trend.ToolStripButton1.PerformClick()
        Trend.TrModPenPanel.LB_Pens.Items.Cast(Of ListViewItem).Single(Function(I) I.SubItems(2).Text = CStr(ID)).Checked = True
        Return Trend.TrendCore.TrendPens.Cast(Of clsTrendPen).Single(Function(P) P.ID = ID And P.PenType = clsTrendPen.tPenTypes.DefaultPen)
    End Function

    ''' <summary>
    ''' C4: the labels of Oven.lay.txt show the Server's live values under their descriptions; in
    ''' edit mode a label is dragged and the labels dialog adds one and removes one; leaving edit
    ''' mode saves the file, and the next start loads it.
    ''' </summary>
    <Fact>
    Public Sub ProcessLayout_LiveLabels_EditedAndSaved_LoadedAtTheNextStart()
        Dim Images As String = Path.Combine(Path.GetTempPath(), "Images" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Images)
        For Each F As String In {"ClientBackground.bmp", "Oven.lay.txt"}
            File.Copy(Path.Combine(GlobalsCommon.ImagesPath, F), Path.Combine(Images, F))
        Next
        GlobalsCommon.ImagesPath = Images
        Dim Srv As Server.frmMain = StartServer()
        Dim Main As Client.frmMain = Nothing
        Dim Noted As New List(Of String)
        Dim Answer As Timer = Nothing
        Try
            Main = StartClient()
            Dim Layout As usrProcessLayout = Find(Of usrProcessLayout)(Main, "ProcessLayout")
            Dim Labels As ArrayList = ServerHarness.GetPrivate(Layout, "colTempLabels")
            Dim Power As clsTempIndicator = Labels(0)
            Assert.Equal({4, 5, 6}, Ids(Labels))
            Assert.True(PumpUntil(Function() Regex.IsMatch(If(Power.IndicatorText, ""), "^Power\r\n[0-9]+ %$")), Power.IndicatorText)
            Assert.Matches("^Drum pressure\r\n-?[0-9]+ Pa$", CType(Labels(2), clsTempIndicator).IndicatorText)
            Dim Drawn As SizeF = ServerHarness.GetPrivate(Power, "MySize")
            Assert.True(Drawn.Width > 0, "the label is drawn")

            Layout.Context_EditModus.PerformClick()
            Dim PB As PictureBox = Layout.PictureBox1
            Dim Start As Point = ServerHarness.GetPrivate(Power, "Location")
            Mouse(PB, "Down", MouseButtons.Left, Start.X + 3, Start.Y + 3)
            Mouse(PB, "Move", MouseButtons.Left, Start.X + 53, Start.Y + 23)
            Mouse(PB, "Move", MouseButtons.Left, Start.X + 103, Start.Y + 53)
            Mouse(PB, "Up", MouseButtons.Left, Start.X + 103, Start.Y + 53)
            Dim Dropped As Point = ServerHarness.GetPrivate(Power, "Location")
            Assert.Equal(New Point(Start.X + 100, Start.Y + 50), Dropped)

            Answer = Answering(Noted, Function(Frm)
                                                Dim Dialog As frmLabelInsert = TryCast(Frm, frmLabelInsert)
                                                If Dialog Is Nothing Then Return False
                                                Dialog.CB_Trend.SelectedIndex = 0
                                                Dialog.CHK_Prefix.Checked = True
                                                Dialog.BT_Add.PerformClick()
                                                Dialog.LB_Labels.SelectedIndex = 1
                                                Dialog.BT_Remove.PerformClick()
                                                Dialog.BT_OK.PerformClick()
                                                Return True
                                            End Function)
            Layout.Context_Labels.PerformClick()
            Labels = ServerHarness.GetPrivate(Layout, "colTempLabels")
            Assert.Equal({4, 6, 1}, Ids(Labels))
            Layout.Context_EditModus.PerformClick()
            Dim Air As clsTempIndicator = Labels(2)
            Assert.True(PumpUntil(Function() Regex.IsMatch(If(Air.IndicatorText, ""), "^Air temperature\r\n[0-9]+°C$")), Air.IndicatorText)
            Dim Lines() As String = File.ReadAllLines(Path.Combine(Images, "Oven.lay.txt"))
            Assert.Equal(3, Lines.Length)
            Assert.EndsWith(";1;4;True;""", Lines(0))
            Assert.EndsWith(";3;6;True;""", Lines(1))
            Assert.Equal("""0;0;4;1;True;""", Lines(2))
            Main.Close()
            StopServer(Srv)
            Srv = Nothing

            Main = StartClient()
            Layout = Find(Of usrProcessLayout)(Main, "ProcessLayout")
            Labels = ServerHarness.GetPrivate(Layout, "colTempLabels")
            Assert.Equal({4, 6, 1}, Ids(Labels))
            Dim Again As Point = ServerHarness.GetPrivate(Labels(0), "Location")
            Assert.InRange(Again.X, Dropped.X - 1, Dropped.X + 1)
            Assert.InRange(Again.Y, Dropped.Y - 1, Dropped.Y + 1)
            Assert.Empty(Noted.Where(Function(N) Not N.StartsWith("frmLabelInsert")))
        Finally
            If Answer IsNot Nothing Then Answer.Enabled = False
            If Main IsNot Nothing Then Main.Close()
            If Srv IsNot Nothing Then StopServer(Srv)
            GlobalsCommon.ImagesPath = ".\Images"
            Directory.Delete(Images, True)
        End Try
    End Sub

    ''' <summary>
    ''' The Server's answer for a label, "value|tolerance|setpoint|factor|unit|": a temperature
    ''' label shows the value in °C (°F in Fahrenheit mode), others the value times the factor with
    ''' the unit; red outside the tolerance around the setpoint, green inside it, white without a
    ''' tolerance; "??" while the roaster is offline.
    ''' </summary>
    <Fact>
    Public Sub LabelsUpdate_FormatsByUnit_ColoursByTolerance_QuestionMarksOffline()
        Dim Layout As New usrProcessLayout
        Dim Labels As ArrayList = ServerHarness.GetPrivate(Layout, "colTempLabels")
        For Each Prefix As String In {"Air" & vbCrLf, "", "Fan" & vbCrLf}
            Labels.Add(New clsTempIndicator With {.PrefixText = Prefix})
        Next
        Dim Job As RealtimeData.RemoteJob = ServerHarness.GetPrivate(Layout, "RJ_Lay")
        Dim Update As Action = Sub()
                                   Job.IsDone = True
                                   Job.JobResults = {"200.00|5.00|195.00|1.000000|°C|", "196.00|5.00|200.00|1.000000|°C|", "24.00|0.00|0.00|50.000000|rpm|"}
                                   ServerHarness.CallPrivate(Layout, "TemperatureLabelsUpdate")
                               End Sub
        Try
            Layout.Device_is_Online = True
            Update()
            Assert.Equal({"Air" & vbCrLf & "200°C", "196°C", "Fan" & vbCrLf & "1200 rpm"}, Labels.Cast(Of clsTempIndicator).Select(Function(L) L.IndicatorText))
            Assert.Equal({Color.Red, Color.Green, Color.White}, Labels.Cast(Of clsTempIndicator).Select(Function(L) L.LabelColor))
            GlobalsCommon.ModeFahrenheit = True
            Update()
            Assert.Equal("Air" & vbCrLf & "392°F", CType(Labels(0), clsTempIndicator).IndicatorText)
            Layout.Device_is_Online = False
            Update()
            Assert.Equal({"Air" & vbCrLf & "??", "??", "Fan" & vbCrLf & "??"}, Labels.Cast(Of clsTempIndicator).Select(Function(L) L.IndicatorText))
        Finally
            GlobalsCommon.ModeFahrenheit = False
            Layout.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Oven.lay.txt: a line per label, its place as fractions of the picture times 10000, its
    ''' indicator and trenddef ids and whether it shows its description; it is read back as written,
    ''' and the labels keep their places on the picture when it is resized.
    ''' </summary>
    <Fact>
    Public Sub LayoutFile_RoundTrip_KeepsPlacesAndPrefixFlag_LabelsFollowResize()
        Dim Images As String = Path.Combine(Path.GetTempPath(), "Images" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Images)
        Dim Written() As String = {"""2534;5000;1;4;True;""", """10000;0;7;2;False;"""}
        File.WriteAllLines(Path.Combine(Images, "Oven.lay.txt"), Written)
        GlobalsCommon.ImagesPath = Images
        Dim Layout As New usrProcessLayout With {.Size = New Size(400, 300)}
        Try
            ServerHarness.CallPrivate(Layout, "LoadLocations")
            Dim Labels As ArrayList = ServerHarness.GetPrivate(Layout, "colTempLabels")
            Dim First As clsTempIndicator = Labels(0), Second As clsTempIndicator = Labels(1)
            Assert.Equal(New PointF(0.2534F, 0.5F), First.RelLocation)
            Assert.Equal({1, 4, 7, 2}, {First.Indicator_ID, First.Measurement_ID, Second.Indicator_ID, Second.Measurement_ID})
            Assert.Equal({True, False}, {First.ShowPrefix, Second.ShowPrefix})
            Layout.Size = New Size(1000, 600)
            Assert.Equal(New Point(253, 300), ServerHarness.GetPrivate(First, "Location"))
            Assert.Equal(New Point(1000, 0), ServerHarness.GetPrivate(Second, "Location"))

            File.Delete(Path.Combine(Images, "Oven.lay.txt"))
            ServerHarness.CallPrivate(Layout, "SaveLocations")
            Assert.Equal(Written, File.ReadAllLines(Path.Combine(Images, "Oven.lay.txt")))
        Finally
            GlobalsCommon.ImagesPath = ".\Images"
            Layout.Dispose()
            Directory.Delete(Images, True)
        End Try
    End Sub

    ''' <summary>
    ''' C5: the pen list offers the logged pens; a pen chosen from it shows the rows that the
    ''' Server logged for it, on the trend's value range (up to T_Max_Setp), and follows them in real time.
    ''' </summary>
    <Fact>
    Public Sub Trend_ChosenPenShowsTheServersLoggedRows_InRealTime()
        Dim Srv As Server.frmMain = StartServer()
        Dim Main As Client.frmMain = Nothing
        Try
            Main = StartClient()
            Dim Trend As usrTrendMod_Paneled = TrendOf(Main)
            Assert.Equal({"Air temperature", "Bean temperature", "Rate of rise", "Power", "Fan speed", "Drum pressure"}, Trend.TrModPenPanel.LB_Pens.Items.Cast(Of ListViewItem).Select(Function(I) I.Text))
            Dim Air As clsTrendPen = ChoosePen(Trend, 1)
            Assert.Equal({0.0, 250.0}, {Air.Value_Min, Air.Value_Max})
            Assert.True(PumpUntil(Function() Air.DataArray.Count >= 2, 15))
            Dim Seen As Integer = Air.DataArray.Count
            Assert.True(PumpUntil(Function() Air.DataArray.Count > Seen, 10), "new rows are shown")
            Dim Logged As New Dictionary(Of Date, Double)
            Using Cmd As New System.Data.SQLite.SQLiteCommand("SELECT time, value FROM trenddata WHERE id = 1 AND device_id = 1", Server.GlobalsCommon.DbConnect1), Reader As System.Data.SQLite.SQLiteDataReader = Cmd.ExecuteReader
                Do While Reader.Read
                    Logged.Add(New clsSortableTime(Nothing, CStr(Reader.GetInt64(0))).DT, Reader.GetDouble(1))
                Loop
            End Using
            For Each Point As clsTrendPen.clsTrendPoint In Air.DataArray
                Assert.Equal(Logged(Point.Timestamp), Point.Value)
            Next
            Assert.InRange(Air.DataArray.Count, Logged.Count - 1, Logged.Count)
        Finally
            If Main IsNot Nothing Then Main.Close()
            StopServer(Srv)
        End Try
    End Sub

    Private Shared Function Whole(ByVal T As Date) As Date
        Return New Date(T.Ticks - T.Ticks Mod TimeSpan.TicksPerSecond)
    End Function

    ''' <summary>
    ''' Zoom in and out halve and double the view (10 s to 24 h); a page or a tenth back or forward
    ''' moves every pen's window into the history, forward no later than now; a dragged area is
    ''' zoomed to and a right-button drag pans by its span; a session picked in frmSessionSelect is
    ''' zoomed to with a second to spare on each side.
    ''' </summary>
    <Fact>
    Public Sub Trend_ZoomAndPan_ToolbarMouseAndSession_Ranges()
        Dim SessionEnd As Date = Whole(Now.AddMinutes(-10)), SessionStart As Date = SessionEnd.AddMinutes(-20)
        NewDatabase("INSERT INTO sessions VALUES(1, 1, " & New clsSortableTime(SessionStart, "").ToString & ", " & New clsSortableTime(SessionEnd, "").ToString & ", 'Kenya');")
        Dim Main As Client.frmMain = StartClient()
        Dim Noted As New List(Of String)
        Dim Answer As Timer = Answering(Noted, Function(Frm)
                                                   Dim Dialog As frmSessionSelect = TryCast(Frm, frmSessionSelect)
                                                   If Dialog Is Nothing Then Return False
                                                   Dialog.ListView1.Items(0).Focused = True
                                                   Dialog.ListView1.Items(0).Selected = True
                                                   Dialog.Btn_OK.PerformClick()
                                                   Return True
                                               End Function)
        Try
            Dim Trend As usrTrendMod_Paneled = TrendOf(Main)
            Dim Pens As List(Of clsTrendPen) = Trend.TrendCore.TrendPens.Cast(Of clsTrendPen).ToList
            Dim P0 As clsTrendPen = Pens(0)
            Assert.Equal(1.0, P0.View_NrHours)
            Trend.ToolStripButton2.PerformClick()
            Assert.All(Pens, Sub(P) Assert.Equal(0.5, P.View_NrHours))
            Trend.ToolStripButton3.PerformClick()
            Assert.Equal(1.0, P0.View_NrHours)
            Dim EndBefore As Date = P0.Time_End
            Trend.ToolStripButton4.PerformClick()
            Assert.All(Pens, Sub(P) Assert.Equal({EndBefore.AddHours(-2), EndBefore.AddHours(-1)}, {P.Time_Start, P.Time_End}))
            Assert.All(Pens, Sub(P) Assert.Equal(clsTrendPen.tTimingModus.Historical, P.TimingModus))
            Trend.ToolStripButton6.PerformClick()
            Assert.Equal(EndBefore.AddHours(-0.9), P0.Time_End)
            Trend.ToolStripButton7.PerformClick()
            Assert.InRange(P0.Time_End, Now.AddSeconds(-2), Now)
            For N As Integer = 1 To 12
                Trend.ToolStripButton2.PerformClick()
            Next
            Assert.Equal(1 / 360, P0.View_NrHours)
            For N As Integer = 1 To 14
                Trend.ToolStripButton3.PerformClick()
            Next
            Assert.Equal(24.0, P0.View_NrHours)

            Dim PB As PictureBox = Trend.TrendCore.PB1
            Dim At As Func(Of Integer, Date) = Function(X) P0.X_To_ExactTimeStamp(X, PB.Width - 90, 40)
            Dim From As Date = At(100), Till As Date = At(300)
            Mouse(PB, "Down", MouseButtons.Left, 300, 100)
            Mouse(PB, "Move", MouseButtons.Left, 100, 100)
            Mouse(PB, "Up", MouseButtons.Left, 100, 100)
            Assert.Equal({From, Till}, {P0.Time_Start, P0.Time_End})
            Dim Span As TimeSpan = At(300).Subtract(At(200))
            Mouse(PB, "Down", MouseButtons.Right, 200, 100)
            Mouse(PB, "Move", MouseButtons.Right, 300, 100)
            Mouse(PB, "Up", MouseButtons.Right, 300, 100)
            Assert.Equal(Till.Subtract(Span), P0.Time_End)

            Trend.ToolStripButton13.PerformClick()
            Assert.InRange(P0.Time_Start, SessionStart.AddSeconds(-1.01), SessionStart.AddSeconds(-0.99))
            Assert.InRange(P0.Time_End, SessionEnd.AddSeconds(0.99), SessionEnd.AddSeconds(1.01))
            Assert.Equal({"frmSessionSelect: Select session"}, Noted.Distinct)
        Finally
            Answer.Enabled = False
            Main.Close()
            Client.My.MyProject.Forms.frmSessionSelect.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The event list shows the roaster's events of the view, newest first; picking one puts the
    ''' cursor on it, and the cursor shows the pens' values there; the relative time axis counts
    ''' from the latest recipe start (play or record) and the cursor adds the time since it.
    ''' </summary>
    <Fact>
    Public Sub Trend_EventsPicked_CursorValues_TimeAxisRelativeToTheLastRecipeStart()
        Dim Base As Date = Whole(Now.AddSeconds(-70))
        Dim Events As String = ""
        For Each E As Tuple(Of Integer, Date) In {Tuple.Create(100, Base.AddHours(-2)), Tuple.Create(103, Base.AddSeconds(10)), Tuple.Create(105, Base.AddSeconds(40))}
            Events &= "INSERT INTO eventlog (event_id,device_id,event_timestamp,event_param,signal_level) values(" & E.Item1 & ",1," & New clsSortableTime(E.Item2, "").ToString & ",'',0);"
        Next
        ' An icon file that is missing leaves its event without an icon.
        NewDatabase(TrendRows(1, Enumerable.Range(0, 30).Select(Function(N) Base.AddSeconds(2 * N)), Function(N) 150 + N) & Events & "UPDATE eventdef SET icon_image = 'Missing.png' WHERE event_id = 103;")
        Dim Main As Client.frmMain = StartClient()
        Try
            Dim Trend As usrTrendMod_Paneled = TrendOf(Main)
            Dim Air As clsTrendPen = ChoosePen(Trend, 1)
            Assert.Equal(30, Air.DataArray.Count)
            ' A pen taken off and registered again reads its points of the same span again.
            Dim Cache As New clsDataSet, From As New clsSortableTime(Base.AddSeconds(-1), ""), Till As New clsSortableTime(Base.AddMinutes(1), "")
            Cache.RegisterTrendpen(1)
            Assert.Equal(30, Cache.AquireData(1, 1, From, Till).Count)
            Cache.UnregisterTrendpen(1)
            Cache.RegisterTrendpen(1)
            Assert.Equal(30, Cache.AquireData(1, 1, From, Till).Count)
            For N As Integer = 1 To 5
                Trend.ToolStripButton2.PerformClick()
            Next
            Trend.ToolStripButton7.PerformClick()
            Trend.ToolStripButton10.PerformClick()
            Dim List As ListView = Trend.TrModEventPanel.ListView1
            Assert.True(PumpUntil(Function() List.Items.Count = 2))
            Assert.Equal({"1st crack", "Recipe record start"}, List.Items.Cast(Of ListViewItem).Select(Function(I) I.SubItems(2).Text))
            ' A selection with no item focused picks nothing.
            List.Items(1).Selected = True
            List.Items(1).Selected = False
            List.Items(0).Focused = True
            List.Items(0).Selected = True
            Trend.ToolStripButton9.PerformClick()
            Dim Value As ListViewItem.ListViewSubItem = Trend.TrModPenPanel.LB_Pens.Items(0).SubItems(1)
            Assert.True(PumpUntil(Function() Value.Text <> ""))
            Assert.InRange(Trend.TrendCore.TrendCursor_Time, Base.AddSeconds(39.5), Base.AddSeconds(40.5))
            Assert.Equal("170°C", Value.Text)

            Trend.ToolStripButton12.PerformClick()
            Assert.Equal("Δ m:s", Trend.ToolStripButton12.Text)
            Assert.True(PumpUntil(Function() Trend.TrendCore.TimeAxisOffset = Base.AddSeconds(10)))
            Assert.True(PumpUntil(Function() Trend.TrendCore.TrendCursor_Comment.EndsWith(vbCrLf & "Δ: " & clsRecipe_by_RoR.TypicalTimeSpanString(30))), Trend.TrendCore.TrendCursor_Comment)
            Trend.ToolStripButton12.PerformClick()
            Assert.Equal("Abs h:m:s", Trend.ToolStripButton12.Text)
            Assert.True(PumpUntil(Function() Trend.TrendCore.TimeAxisOffset = New Date(0)))
        Finally
            Client.My.MySettings.Default.TimeAxisMode_Relative = False
            Main.Close()
        End Try
    End Sub

    ''' <summary>
    ''' File > Export CSV: a header of date, time, work order and the chosen pens, then a row per
    ''' point of the work-order pen with each pen's value there. File > Print preview opens the
    ''' preview (without a printer here it renders no page), whose page shows the pens on the chart.
    ''' </summary>
    <Fact>
    Public Sub ExportCsv_RowPerWorkOrderPoint_PrintPageDrawsThePens()
        Dim Base As Date = Whole(Now.AddSeconds(-30))
        Dim Times As IEnumerable(Of Date) = Enumerable.Range(0, 3).Select(Function(N) Base.AddSeconds(2 * N))
        NewDatabase(TrendRows(8, Times, Function(N) 4711) & TrendRows(1, Times, Function(N) 150.5 + N) & TrendRows(2, Times, Function(N) 50.25))
        Dim Csv As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".csv")
        Dim Main As Client.frmMain = StartClient()
        Dim Noted As New List(Of String)
        Dim Answer As Timer = Answering(Noted, Function(Frm)
                                                   If Frm.Text <> "Save As" Then Return False
                                                   Frm.Controls.OfType(Of ComboBox).Single(Function(C) C.Text = "untitled.csv").Text = Csv
                                                   Frm.Controls.OfType(Of Button).Single(Function(B) B.Text = "Save").PerformClick()
                                                   Return True
                                               End Function)
        Try
            Dim Trend As usrTrendMod_Paneled = TrendOf(Main)
            ChoosePen(Trend, 1)
            ChoosePen(Trend, 2)
            Main.MenuItem_Export.PerformClick()
            Dim D As String = Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator
            Dim Expected As New List(Of String) From {"Date" & D & "Time" & D & "WordOrderNr" & D & "Air temperature" & D & "Bean temperature" & D}
            For N As Integer = 0 To 2
                Expected.Add(Times(N).ToString("d") & D & Times(N).ToString("T") & D & "4711" & D & (150.5 + N).ToString("F1") & D & 50.25.ToString("F1") & D)
            Next
            Assert.Equal(Expected, File.ReadAllLines(Csv))
            Main.MenuItem_PrintPreview.PerformClick()
            Assert.Contains("PrintPreviewDialog: ", Noted)
            Assert.Contains("MessageBoxForm: The trend data was exported.", Noted)

            Trend.TrendCore.PanAndZoom(Times(2).AddSeconds(1), Times(0).AddSeconds(-1))
            Using Page As New Bitmap(850, 1100), G As Graphics = Graphics.FromImage(Page)
                G.Clear(Color.White)
                Dim Args As New Printing.PrintPageEventArgs(G, New Rectangle(100, 100, 650, 900), New Rectangle(0, 0, 850, 1100), Nothing)
                ServerHarness.CallPrivate(Trend, "PrintDocument1_PrintPage", Trend.PrintDocument1, Args)
                Dim Red As Func(Of Integer, Integer, Integer, Integer, Integer) = Function(X0, Y0, X1, Y1) (From X In Enumerable.Range(X0, X1 - X0) From Y In Enumerable.Range(Y0, Y1 - Y0) Where Page.GetPixel(X, Y).R > 200 And Page.GetPixel(X, Y).G < 80 And Page.GetPixel(X, Y).B < 80).Count
                Assert.True(Red(100, 100, 600, 400) > 20, "the bean pen on the chart")
                Assert.True(Red(100, 450, 120, 480) > 20, "its swatch in the legend")
                Assert.False(Args.HasMorePages)
            End Using
        Finally
            Answer.Enabled = False
            Main.Close()
            File.Delete(Csv)
        End Try
    End Sub

End Class
