Imports LogServices
Imports LogServices.RealtimeData
Imports Microsoft.Win32
Imports Server
Imports Xunit

Public Class ServerLoggingTests
    ''' <summary>
    ''' S5: in Mode > Simulation the unconnected roaster 2 follows SimulationCurve while the
    ''' connected roaster 1 does not; Roaster commands sends to tag 77 and shows what a client
    ''' wrote there.
    ''' </summary>
    <Fact>
    Public Sub Simulation_FeedsTheUnconnectedRoasterAndPassesRoasterCommandsBothWays()
        Dim Main As frmMain = Start("127.0.0.1", "10.255.255.1")
        Try
            Main.Mode_Simu.PerformClick()
            Assert.True(PumpUntil(Function() CStr(frmMain.DLL_TAGS(1, 57).CurrentValue) = "540"))
            Assert.InRange(CDbl(frmMain.DLL_TAGS(1, 1).CurrentValue), 100.0, 140.0)
            Assert.Equal("180", CStr(frmMain.DLL_TAGS(1, 58).CurrentValue))
            Assert.NotEqual("540", CStr(frmMain.DLL_TAGS(0, 57).CurrentValue))

            Main.MenuItem8.PerformClick()
            Dim Commands As frmRoasterCommands = Server.My.MyProject.Forms.frmRoasterCommands
            Commands.NumericUpDown1.Value = 7
            Commands.Button_Send.PerformClick()
            Assert.True(PumpUntil(Function() CStr(frmMain.DLL_TAGS(1, 77).CurrentValue) = "7"))

            ClientJob(JobTypeNr.Source3_WritePlcValues, "Coffee2.simatic", {"77"}, {"12"})
            Assert.True(PumpUntil(Function() Commands.Label_Command.Text = "Roaster command: 12"))
            Commands.Close()
        Finally
            [Stop](Main)
        End Try
    End Sub

    ''' <summary>
    ''' S6: a simulated roaster is online (its heartbeat moves): the logged pens get a row each log
    ''' interval (the setting, 3 s by default); 4 h without events puts the logger in standby and
    ''' stops them; job 9 wakes it, and so does Mode > No standby, after which it stays awake.
    ''' </summary>
    <Fact>
    Public Sub TrendLogging_LogsWhileOnline_StandbyStopsIt_Job9AndNoStandbyKeepItGoing()
        Dim Main As frmMain = Start("10.255.255.1")
        Try
            Main.Mode_Simu.PerformClick()
            Dim Logger As usrDeviceLogger = CType(ServerHarness.GetPrivate(Main, "Device_Loggers"), ArrayList)(0)
            Assert.True(PumpUntil(Function() Scalar("SELECT COUNT(DISTINCT time) FROM trenddata WHERE id = 1") >= 2, 15))
            Assert.Equal(0L, Scalar("SELECT COUNT(*) FROM trenddata WHERE id = 7"))
            Assert.Equal(7L, Scalar("SELECT COUNT(DISTINCT id) FROM trenddata"))
            Dim Times As New List(Of Date)
            For Each TS As Object In Column("SELECT time FROM trenddata WHERE id = 1 ORDER BY time")
                Times.Add(New clsSortableTime(Nothing, CStr(TS)).DT)
            Next
            Assert.True(Times(1).Subtract(Times(0)).TotalMilliseconds >= TrendingInterval - 100)
            Assert.Equal("Online (active)", Logger.Label4.Text)

            FourHoursWithoutEvents(Logger)
            Assert.True(PumpUntil(Function() Logger.Label4.Text = "Online (standby)"))
            Dim Rows As Object = Scalar("SELECT COUNT(*) FROM trenddata")
            PumpUntil(Function() False, 7)
            Assert.Equal(Rows, Scalar("SELECT COUNT(*) FROM trenddata"))

            Assert.Equal({""}, ClientJob(JobTypeNr.Source9_WakeUpDatalogger, "Coffee1.simatic"))
            Assert.True(PumpUntil(Function() Scalar("SELECT COUNT(*) FROM trenddata") > Rows))
            Assert.Equal("Online (active)", Logger.Label4.Text)

            FourHoursWithoutEvents(Logger)
            Assert.True(PumpUntil(Function() Logger.Label4.Text = "Online (standby)"))
            Main.Mode_NoStandby.PerformClick()
            Assert.True(Main.Mode_NoStandby.Checked)
            Assert.True(PumpUntil(Function() Logger.Label4.Text = "Online (active)"))
            FourHoursWithoutEvents(Logger)
            PumpUntil(Function() False, 3.5)
            Assert.Equal("Online (active)", Logger.Label4.Text)
        Finally
            [Stop](Main)
        End Try
    End Sub

    ''' <summary>
    ''' S7: through the link to the PLC, bit tag 65 (event 10, bit on) going from 0 to 1 adds an
    ''' eventlog row, sets eventdef.actual_value and wakes the logger from standby; back to 0 it
    ''' sets actual_value only. Counter tag 66 (event 13) is never logged; alarm tag 23 (event 1)
    ''' is logged both ways.
    ''' </summary>
    <Fact>
    Public Sub EventLogging_BitOnLogsTheRisingEdge_CounterNone_AlarmBoth_AnEventWakesTheLogger()
        Dim Main As frmMain = Start("127.0.0.1")
        Try
            Dim Logger As usrDeviceLogger = CType(ServerHarness.GetPrivate(Main, "Device_Loggers"), ArrayList)(0)
            SetTags("0", 65, 66, 23)
            Assert.True(PumpUntil(Function() CStr(frmMain.DLL_TAGS(0, 65).CurrentValue) = "False" And CStr(frmMain.DLL_TAGS(0, 23).CurrentValue) = "False"))
            PumpUntil(Function() False, 0.5)
            FourHoursWithoutEvents(Logger)
            Assert.True(PumpUntil(Function() ServerHarness.GetPrivate(Logger, "Device_Standby")))

            SetTags("1", 65, 66, 23)
            Assert.True(PumpUntil(Function() Scalar("SELECT COUNT(*) FROM eventlog WHERE event_id = 10") > 0))
            Assert.Equal(1L, Scalar("SELECT signal_level FROM eventlog WHERE event_id = 10 AND device_id = 1"))
            Assert.Equal(1L, Scalar("SELECT actual_value FROM eventdef WHERE event_id = 10"))
            Assert.False(ServerHarness.GetPrivate(Logger, "Device_Standby"))
            Assert.True(PumpUntil(Function() Scalar("SELECT actual_value FROM eventdef WHERE event_id = 13") = 1L))
            Assert.Equal(0L, Scalar("SELECT COUNT(*) FROM eventlog WHERE event_id = 13"))

            SetTags("0", 65, 23)
            Assert.True(PumpUntil(Function() Scalar("SELECT actual_value FROM eventdef WHERE event_id = 10") = 0L))
            Assert.Equal(1L, Scalar("SELECT COUNT(*) FROM eventlog WHERE event_id = 10"))
            Assert.Equal({0L, 1L}, Column("SELECT signal_level FROM eventlog WHERE event_id = 1 ORDER BY event_seq DESC LIMIT 2").ToArray)
        Finally
            [Stop](Main)
        End Try
    End Sub

    ''' <summary>Values for tags of device 1, as the realtime server sets a client's write.</summary>
    Private Sub SetTags(ByVal Value As String, ByVal ParamArray Tags() As Integer)
        For Each Tag As Integer In Tags
            frmMain.DLL_TAGS(0, Tag).NewValue = Value
        Next
    End Sub

    Private Shared Starts As Integer

    ''' <summary>
    ''' S7_1200 roasters at the given addresses; an address the PLC stand-in refuses stays
    ''' unconnected. Link forms left by an earlier test are stopped first. The realtime server
    ''' gets a port of this start's own (a stopped one keeps its port), set as in the settings.
    ''' </summary>
    Private Function Start(ByVal ParamArray Addresses() As String) As frmMain
        StopLinkForms()
        ServerHarness.ConfigureRoasters(Array.ConvertAll(Addresses, Function(A) Common.tCpuType.S7_1200))
        For N As Integer = 1 To Addresses.Length
            Dim RK As RegistryKey = Nothing
            RegistryAccess.OpenAndCreateIfNotExist(RK, RegistryAccess.REGKEY_OPC_SETTINGS & "\\Roaster" & N)
            RK.SetValue("IP address", Addresses(N - 1))
            RK.Close()
        Next
        Dim Port As String = GetSetting("MeltavikLogServerV5", "Settings", "RealtimeServerPort", "9105")
        Starts += 1
        SaveSetting("MeltavikLogServerV5", "Settings", "RealtimeServerPort", CStr(19540 + Starts))
        Start = ServerHarness.StartBehindLicence(Admin:=True)
        SaveSetting("MeltavikLogServerV5", "Settings", "RealtimeServerPort", Port)
    End Function

    ''' <summary>Exit, then the link forms, which Exit leaves polling, are stopped too.</summary>
    Private Sub [Stop](ByVal Main As frmMain)
        Main.Mode_Run_Online.PerformClick()
        ServerHarness.Stop_(Main)
        StopLinkForms()
    End Sub

    Private Sub StopLinkForms()
        If frmConnect_Simatic1 IsNot Nothing Then frmConnect_Simatic1.Dispose()
        If frmConnect_Moeller1 IsNot Nothing Then frmConnect_Moeller1.Dispose()
    End Sub

    ''' <summary>The logger's last event (or wake-up) 4 h back, as if no event had come since.</summary>
    Private Sub FourHoursWithoutEvents(ByVal Logger As usrDeviceLogger)
        Logger.GetType.GetField("TS_LastEvent", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Logger, Now.AddHours(-4))
    End Sub

    Private Function Scalar(ByVal Sql As String) As Object
        Using Cmd As New SQLite.SQLiteCommand(Sql, DbConnect1)
            Return Cmd.ExecuteScalar()
        End Using
    End Function

    Private Function Column(ByVal Sql As String) As List(Of Object)
        Column = New List(Of Object)
        Using Cmd As New SQLite.SQLiteCommand(Sql, DbConnect1), Reader As SQLite.SQLiteDataReader = Cmd.ExecuteReader
            Do While Reader.Read
                Column.Add(Reader.GetValue(0))
            Loop
        End Using
    End Function

    ''' <summary>One job of a Client's realtime client on the Server's port; its results.</summary>
    Private Function ClientJob(ByVal Type As JobTypeNr, ByVal Resource As String, Optional ByVal Items() As String = Nothing, Optional ByVal Values() As String = Nothing) As String()
        Dim Client As New clsRealtimeClient
        Dim Job As New RemoteJob
        Client.JobList.Add(Job)
        Dim Details As String = ""
        Assert.Equal(clsRealtimeClient.TransactionResult.Success, Client.Connect("127.0.0.1", 50, 2000, 1, RealtimeServerPort, Details))
        Job.StartJob(Type, Resource, Items, Values)
        Assert.True(PumpUntil(Function() Job.IsDone))
        Client.LogOff()
        Return Job.JobResults
    End Function
End Class
