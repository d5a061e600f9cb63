Imports System.IO
Imports LogServices
Imports LogServices.RealtimeData
Imports Microsoft.Win32
Imports Server
Imports Xunit

Public Class ServerJobsTests
    ''' <summary>Pumps the window's events until Done, for at most 5 s.</summary>
    Private Shared Sub PumpUntil(ByVal Done As Func(Of Boolean))
        Dim Until As Date = Now.AddSeconds(5)
        Do Until Done() Or Now > Until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>
    ''' Runs Opens; a timer hands each modal dialog that it shows to Answer, once, outside the tick
    ''' (Mono's timer does not tick again while its handler waits on a nested dialog).
    ''' </summary>
    Private Shared Sub WithDialogs(ByVal Opens As Action, ByVal Answer As Action(Of Form))
        Dim Answered As New List(Of Form)
        Dim T As New Timer With {.Interval = 200}
        AddHandler T.Tick,
            Sub()
                For Each F As Form In Application.OpenForms
                    If F.Modal And Not Answered.Contains(F) Then Answered.Add(F) : F.BeginInvoke(Answer, F) : Exit For
                Next
            End Sub
        T.Start()
        Try
            Opens()
        Finally
            T.Dispose()
        End Try
    End Sub

    Private Shared Function Logger(ByVal Main As frmMain) As usrDeviceLogger
        Return CType(ServerHarness.GetPrivate(Main, "Device_Loggers"), ArrayList)(0)
    End Function

    ''' <summary>S2 and S3: the database installed and opened, and a logger tab per roaster.</summary>
    <Fact>
    Public Sub BehindLicence_InstallsTheDatabaseAndOpensATabPerRoaster()
        ServerHarness.ConfigureRoasters({Common.tCpuType.S7_1200, Common.tCpuType.Moeller_ME})
        Dim Main As frmMain = ServerHarness.StartBehindLicence()
        Try
            Assert.Contains("Database created.", Main.ToolStripStatusLabel3.Text)
            Assert.True(DbConnectionOpen)
            Assert.Equal(2, Main.TabControl1.TabPages.Count)
            DbCommand1.CommandText = "SELECT COUNT(*) FROM devices"
            Assert.Equal(2L, DbCommand1.ExecuteScalar())
        Finally
            ServerHarness.Stop_(Main)
        End Try
        Assert.False(DbConnectionOpen)

        ' A working database that fails to open (SQLite takes no path over 512 bytes): after the
        ' message the window still comes up, without tabs.
        ServerHarness.ConfigureRoasters({})
        Dim Top As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N") & New String("d"c, 200))
        Dim Deep As String = Path.Combine(Top, New String("e"c, 250), New String("f"c, 100)) & Path.DirectorySeparatorChar
        AddHandler Server.My.MyProject.Forms.frmMain.Load, Sub() DatabaseDefs.DbDstFolder = Deep
        WithDialogs(Sub() Main = ServerHarness.StartBehindLicence(), Sub(F) F.Close())
        Try
            Assert.False(DbConnectionOpen)
            Assert.Equal(0, Main.TabControl1.TabPages.Count)
        Finally
            ServerHarness.Stop_(Main)
            Directory.Delete(Top, True)
        End Try
    End Sub

    ''' <summary>S2: the shipped database replaces the working one when its write time changes.</summary>
    <Fact>
    Public Sub DatabaseReInstall_UpdatesOnAChangedShippedFileAndContinuesOnTheSame()
        Dim Shipped As String = ServerHarness.NewWorkFolder()
        File.Copy(DatabaseDefs.DbSrcFolder & DatabaseDefs.DbFile, Shipped & DatabaseDefs.DbFile)
        ServerHarness.NewWorkFolder()
        DatabaseDefs.DbSrcFolder = Shipped
        Dim Done As String = ""
        DatabaseFile_ReInstall(Done)
        Assert.Equal("Database created. ", Done)
        DatabaseFile_ReInstall(Done)
        Assert.Equal("Database continued. ", Done)
        File.WriteAllText(DatabaseDefs.DbDstFolder & DatabaseDefs.DbFile, "")
        File.SetLastWriteTime(Shipped & DatabaseDefs.DbFile, Now.AddHours(1))
        DatabaseFile_ReInstall(Done)
        Assert.Equal("Database updated to newer version. ", Done)
        Assert.Equal(New FileInfo(Shipped & DatabaseDefs.DbFile).Length, New FileInfo(DatabaseDefs.DbDstFolder & DatabaseDefs.DbFile).Length)
        DatabaseFile_ReInstall(Done)
        Assert.Equal("Database continued. ", Done)
    End Sub

    ''' <summary>S3: a new RoasterN key gets the defaults; a CPU type without a resource gives no row.</summary>
    <Fact>
    Public Sub DeviceTableQuery_WritesDefaultsForANewRoasterAndSkipsACpuTypeWithoutResource()
        ServerHarness.ConfigureRoasters({Common.tCpuType.S7_300, Common.tCpuType.S7_1200})
        Dim Key As String = RegistryAccess.REGKEY_OPC_SETTINGS & "\\Roaster3"
        Registry.CurrentUser.DeleteSubKeyTree(Key, False)
        Registry.CurrentUser.OpenSubKey(RegistryAccess.REGKEY_OPC_SETTINGS & "\\Roaster2", True).SetValue("CPU type", 0, RegistryValueKind.DWord)
        RegistryAccess.NrOfRoasters = 3
        Try
            Dim Query As String = ""
            RegistryAccess.DeviceTableQuery(Query)
            Assert.Equal("DELETE FROM devices;" & _
                         "INSERT INTO devices(device_id,resource,description,roaster_model_id) VALUES(1,'Coffee1.simatic','[Roaster description]',0);" & _
                         "INSERT INTO devices(device_id,resource,description,roaster_model_id) VALUES(3,'Coffee3.simatic','[Roaster description]',0);", Query)
            Assert.Equal("COM3", Registry.CurrentUser.OpenSubKey(Key).GetValue("Comport"))
        Finally
            Registry.CurrentUser.DeleteSubKeyTree(Key, False)
            ServerHarness.ConfigureRoasters({Common.tCpuType.S7_300, Common.tCpuType.S7_1200})
        End Try
    End Sub

    ''' <summary>
    ''' S4: a Client's realtime client, on the port of the settings, gets the device's tag values,
    ''' live trend values, dongle id, online state and PLC version, writes setpoints through the
    ''' link, and wakes the loggers.
    ''' </summary>
    <Fact>
    Public Sub RealtimeServer_AnswersTheClientsJobsForTheDevice()
        ServerHarness.ConfigureRoasters({Common.tCpuType.S7_1200})
        Trender.colTrenders.Clear()
        Dim Main As frmMain = ServerHarness.StartBehindLicence()
        Dim Client As New clsRealtimeClient
        Try
            Dim Result As clsRealtimeClient.TransactionResult
            WithDialogs(Sub() Result = Client.Connect("127.0.0.1", 20, 2000, 1, RealtimeServerPort, ""), Sub(F) F.Close())
            Assert.Equal(clsRealtimeClient.TransactionResult.Success, Result)
            RealtimeTests.RunJob(Client, JobTypeNr.Source3_WritePlcValues, "Coffee1.simatic", {"58", "57"}, {"200", "412"})
            Assert.Equal("200", frmMain.DLL_TAGS(0, 58).NewValue)
            PumpUntil(Function() CStr(frmMain.DLL_TAGS(0, 57).CurrentValue) = "412" And Trender.colTrenders(1).Setpoint = 200)
            Assert.Equal("200", RealtimeTests.RunJob(Client, JobTypeNr.Source2_ReadPlcValues, "Coffee1.simatic", {"58"})(0))
            Assert.Equal("412", RealtimeTests.RunJob(Client, JobTypeNr.Source8_ReadPlcVersionNr, "Coffee1.simatic")(0))
            Assert.Equal("1", RealtimeTests.RunJob(Client, JobTypeNr.Source7_DeviceOnlineCheck, "Coffee1.simatic")(0))
            Assert.Equal("??", RealtimeTests.RunJob(Client, JobTypeNr.Source4_ReadDongleInfo, "Coffee1.simatic")(0))
            Assert.EndsWith("|5.00|200.00|1.000000|°C|", RealtimeTests.RunJob(Client, JobTypeNr.Source1_LiveTrendValues, "Coffee1.simatic", {"2"})(0))
            Logger(Main).GetType.GetField("Device_Standby", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Logger(Main), True)
            RealtimeTests.RunJob(Client, JobTypeNr.Source9_WakeUpDatalogger, "Coffee1.simatic")
            Assert.False(ServerHarness.GetPrivate(Logger(Main), "Device_Standby"))
            Client.LogOff()
        Finally
            ServerHarness.Stop_(Main)
        End Try
    End Sub

    ''' <summary>S10: Extra > Settings saves the values and hands them on, and the next start reads them.</summary>
    <Fact>
    Public Sub Settings_AreSavedHandedToTheLoggersAndReadAtTheNextStart()
        ServerHarness.ConfigureRoasters({Common.tCpuType.S7_1200})
        Dim Main As frmMain = ServerHarness.StartBehindLicence(Admin:=True)
        Try
            WithDialogs(Sub() Main.MenuItem3.PerformClick(),
                Sub(F)
                    Dim S As frmSettings = F
                    S.NumericUpDown1.Value = 5 : S.NumericUpDown2.Value = 20 : S.TextBox5.Text = "9106"
                    S.Button_OK.PerformClick()
                End Sub)
            Assert.Equal({"5", "20", "9106"}, {GetSetting("MeltavikLogServerV5", "Settings", "Loginterval"), GetSetting("MeltavikLogServerV5", "Settings", "MaxLogfileSize"), GetSetting("MeltavikLogServerV5", "Settings", "RealtimeServerPort")})
            Assert.Equal(5000, Logger(Main).Timer_Slow.Interval)
            ServerHarness.Stop_(Main)
            Main = ServerHarness.StartBehindLicence()
            Assert.Equal({5000, 20, 9106}, {TrendingInterval, MaxLogfileSize, RealtimeServerPort})
            Assert.Equal(5000, Logger(Main).Timer_Slow.Interval)
        Finally
            ServerHarness.Stop_(Main)
            DeleteSetting("MeltavikLogServerV5")
        End Try
    End Sub

    ''' <summary>File > Login with Password; gives the text of the message box that follows, if any.</summary>
    Private Shared Function LogIn(ByVal Main As frmMain, ByVal Password As String) As String
        Dim Said As String = ""
        WithDialogs(Sub() Main.MenuItem_Login.PerformClick(),
            Sub(F)
                If TypeOf F Is LoginForm Then
                    CType(F, LoginForm).TextBox_Password.Text = Password
                    CType(F, LoginForm).Button_OK.PerformClick()
                Else
                    Said = ServerHarness.GetPrivate(F, "msgbox_text")
                    F.Close()
                End If
            End Sub)
        Return Said
    End Function

    ''' <summary>S11: only the right password enables the Mode and Extra menus; Logout disables them.</summary>
    <Fact>
    Public Sub Login_RightPasswordEnablesTheMenus_WrongOneDoesNot_LogoutDisables()
        ServerHarness.ConfigureRoasters({Common.tCpuType.S7_1200})
        Dim Main As frmMain = ServerHarness.StartBehindLicence()
        Try
            Assert.False(Main.MenuItem_Mode.Enabled Or Main.MenuItem_Extra.Enabled)
            Assert.Contains("Wrong password", LogIn(Main, "wrong"))
            Assert.False(Main.MenuItem_Mode.Enabled Or Main.MenuItem_Extra.Enabled)
            LogIn(Main, "settings")
            Assert.True(Main.MenuItem_Mode.Enabled And Main.MenuItem_Extra.Enabled)
            Main.MenuItem_Logout.PerformClick()
            Assert.False(Main.MenuItem_Mode.Enabled Or Main.MenuItem_Extra.Enabled)
        Finally
            ServerHarness.Stop_(Main)
        End Try
        Main = ServerHarness.StartBehindLicence(Admin:=True)
        Try
            ' admin=true asks for the password: the settings password gives its level.
            Assert.Equal(0, CInt(CType(ServerHarness.GetPrivate(Main, "LoginForm"), LoginForm).CurrentAccessLevel))
            Assert.True(Main.MenuItem_Mode.Enabled And Main.MenuItem_Extra.Enabled)
        Finally
            ServerHarness.Stop_(Main)
        End Try
    End Sub

    ''' <summary>S12: Offline stops the loggers, Run and Simulation start them; No standby toggles.</summary>
    <Fact>
    Public Sub Modes_OfflineStopsTheLoggers_RunAndSimulationStartThem_NoStandbyToggles()
        ServerHarness.ConfigureRoasters({Common.tCpuType.S7_1200})
        Dim Main As frmMain = ServerHarness.StartBehindLicence(Admin:=True)
        Try
            Dim L As usrDeviceLogger = Logger(Main)
            Main.Mode_Offline.PerformClick()
            Assert.False(L.Timer_Fast.Enabled Or L.Timer_Slow.Enabled)
            Assert.Equal(ServerModi.Offline, L.CurrentServerMode)
            Main.Mode_Simu.PerformClick()
            Assert.True(L.Timer_Fast.Enabled And L.Timer_Slow.Enabled And Main.Mode_Simu.Checked And Not Main.Mode_Offline.Checked)
            Assert.Equal(ServerModi.Simulation, L.CurrentServerMode)
            Main.Mode_Offline.PerformClick()
            Main.Mode_Run_Online.PerformClick()
            Assert.True(L.Timer_Fast.Enabled And L.Timer_Slow.Enabled And Main.Mode_Run_Online.Checked)
            Assert.Equal(ServerModi.Run_Online, CurrentServerModus)
            Main.Mode_NoStandby.PerformClick()
            Assert.True(Main.Mode_NoStandby.Checked)
            Main.Mode_NoStandby.PerformClick()
            Assert.False(Main.Mode_NoStandby.Checked)
        Finally
            ServerHarness.Stop_(Main)
        End Try
    End Sub

    ''' <summary>S13: About, a double-click on the tray icon, and Exit stopping the realtime server, the links and the database.</summary>
    <Fact>
    Public Sub AboutTrayAndExit_StopTheServerTheLinksAndTheDatabase()
        ServerHarness.ConfigureRoasters({Common.tCpuType.S7_1200})
        Dim Main As frmMain = ServerHarness.StartBehindLicence()
        Dim RealtimeServer As clsRealtimeServer = ServerHarness.GetPrivate(Main, "RealtimeServer")
        Dim Link As Object = frmConnect_Simatic1.RoasterModules(0)
        Try
            Dim About As Form = Nothing
            WithDialogs(Sub() Main.MenuItem_About.PerformClick(),
                Sub(F)
                    About = F
                    CType(F, frmAbout).Btn_Ok.PerformClick()
                End Sub)
            Assert.IsType(Of frmAbout)(About)
            About.Dispose()
            Main.Hide()
            Main.NotifyIcon1.Visible = True
            Main.NotifyIcon1.GetType.GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Main.NotifyIcon1, {EventArgs.Empty})
            Assert.True(Main.Visible And Not Main.NotifyIcon1.Visible)
            Assert.Equal(FormWindowState.Normal, Main.WindowState)
            Assert.True(CBool(Link.isConnected))
        Finally
            ServerHarness.Stop_(Main)
        End Try
        Assert.True(RealtimeServer.ServerIdle)
        Assert.False(CBool(Link.isConnected))
        Assert.False(DbConnectionOpen)
    End Sub

    ''' <summary>S14: the dongle timer's balloon gives the stand-in's answer; no release file is made.</summary>
    <Fact>
    Public Sub DongleTimer_ShowsNoDongleInItsBalloon_AndMakesNoReleaseFile()
        ServerHarness.ConfigureRoasters({Common.tCpuType.S7_1200})
        Dim Main As frmMain = ServerHarness.StartBehindLicence()
        Try
            PumpUntil(Function() Main.NotifyIcon1.BalloonTipText <> "")
            Assert.Equal("Error! No dongles detected!", Main.NotifyIcon1.BalloonTipText)
            Assert.Equal(5000, Main.Tmr_DongleRead.Interval)
            Assert.Equal("??", CType(ServerHarness.GetPrivate(Main, "RealtimeServer"), clsRealtimeServer).Dongle_ID)
            Assert.Equal("-", Main.ToolStripStatusLabel4.Text)
            Assert.False(File.Exists(FileCrypter.HwReleaseFolder & "Release.cry"))
        Finally
            ServerHarness.Stop_(Main)
        End Try
    End Sub
End Class
