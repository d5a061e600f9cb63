Imports System.ComponentModel
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Globalization
Imports LogServices.Common
Imports LogServices.RealtimeData
Imports System.Threading
Imports LogServices


''' <summary>
''' Main window of the data server. On load it reads the registry settings, runs the protection
''' check and reads the encrypted licence, then opens the database and creates the realtime server.
''' On first show it builds one usrDeviceLogger tab per devices row, fills DLL_TAGS from taglist and
''' starts the loggers. After that, timers drive the status bar, dongle polling and trenddata
''' upkeep.
''' </summary>
Public Class frmMain

    Public Sub New()
        ' Culture is forced to en-US before InitializeComponent, so that CDbl, CSng and CInt on
        ' the registry strings in frmMain_Load parse with a dot decimal separator whatever the
        ' regional settings of the PC are.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Thread.CurrentThread.CurrentUICulture = New CultureInfo("en-US")
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Assigned only in frmMain_Load, and only when the licence reads and validates; frmMain_Shown
    ''' and frmMain_Closing test it for Nothing, because it stays unset otherwise.
    ''' </summary>
    Dim WithEvents RealtimeServer As LogServices.RealtimeData.clsRealtimeServer
    Dim frmSettings1 As New Server.frmSettings
    Public LicenseInfoFile As String
    ''' <summary>
    ''' WithEvents lets AccessLevelChanged re-run EnableAuthorisation whenever the login level
    ''' changes.
    ''' </summary>
    Dim WithEvents LoginForm As New LogServices.LoginForm(5)
    ''' <summary>
    ''' Set by RealtimeServer_LoginLogoff when the client count falls to zero and NoLogOff is off;
    ''' the next Tmr_ScreenRefresh tick then closes the form.
    ''' </summary>
    Dim LastClientLoggedOff As Boolean
    ''' <summary>
    ''' Structure handed to every dris_code check; its ret_code keeps the last check result, which
    ''' Tmr_DongleRead_Tick compares with 0 to learn whether the previous poll succeeded.
    ''' </summary>
    Dim dris As dris_code.DRIS = New dris_code.DRIS()
    Dim Instc_Id As String
    ''' <summary>
    ''' Set by the "nologoff=true" argument; it keeps the window visible after start and stops the
    ''' last client's logoff from closing the server.
    ''' </summary>
    Dim NoLogOff As Boolean
    ''' <summary>
    ''' Index 1 holds the last realtime server message and index 2 the client count text; handlers
    ''' only write here, and Tmr_ScreenRefresh_Tick copies both to the status labels.
    ''' </summary>
    Dim StatusBarText(2) As String
    Private Terminated As Boolean
    ''' <summary>
    ''' Becomes True in frmMain_Shown when Release.cry matches the hex form of the installation id
    ''' computed from the physical drive; the dongle timer then skips the hardware check.
    ''' </summary>
    Dim NoDongleByHwId As Boolean = False

    ''' <summary>
    ''' Indexed as (logger index, mpt_tag_id); frmMain_Shown replaces this 1 by 1 placeholder with
    ''' the real size before handing it to the realtime server.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Shared DLL_TAGS(0, 0) As MPT

#Region "Power Management"
    ' Enumerated type for the control messages sent to the SetThreadExecutionState function.
    Private Enum EXECUTION_STATE As Integer
        ES_SYSTEM_REQUIRED = &H1
        ES_DISPLAY_REQUIRED = &H2
        ''' <summary>
        ''' ES_CONTINUOUS together with the other two flags in No_Sleep keeps the system and display
        ''' requirement in force until the thread calls SetThreadExecutionState again, instead of
        ''' resetting the idle timer only once.
        ''' </summary>
        ES_CONTINUOUS = &H80000000
    End Enum

    ' Import SetThreadExecutionState Win32 API and necessary flags
    Private Declare Function SetThreadExecutionState Lib "kernel32" ( _
       ByVal esflags As EXECUTION_STATE) As EXECUTION_STATE

#End Region

#Region "Main & Init"
    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment for its controls and common dialogs.
    ''' </summary>
    <System.STAThreadAttribute()> _
     Public Shared Sub Main()
        ' Runs the message loop on the default instance of frmMain, so Load and Shown below fire
        ' in that order.
        System.Windows.Forms.Application.Run(frmMain)
    End Sub

    ''' <summary>
    ''' Registry application and section names for GetSetting and SaveSetting; renaming them makes
    ''' the server lose its stored interval, log size and port.
    ''' </summary>
    Private Const APPNAME = "MeltavikLogServerV5"
    Private Const SETTING = "Settings"
    Private Const LOGINTERVAL = "Loginterval"
    Private Const MAX_LOGFILE_SIZE = "MaxLogfileSize"
    Private Const REALTIME_SERVER_PORT = "RealtimeServerPort"
    ''' <summary>
    ''' Written into dris.var_a when a poll succeeds right after a failed one, so the same tick can
    ''' show the "Dongle re-inserted" balloon.
    ''' </summary>
    Private Const DONGLE_RECONNECTED As Integer = 123
    ''' <summary>
    ''' Reported as RealtimeServer.Dongle_ID according to whether the A01 or the A04 check
    ''' succeeded.
    ''' </summary>
    Private Const DONGLE_VERSION_A01 As String = "WELLAREX_A01"
    Private Const DONGLE_VERSION_A04 As String = "WELLAREX_A04"

    ''' <summary>
    ''' One usrDeviceLogger per devices row, in device_id order; the list index is the first
    ''' DLL_TAGS index and, plus one, the number of the Roaster registry key.
    ''' </summary>
    Private Device_Loggers As New ArrayList
#End Region

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Read settings from registry
        TrendingInterval = CDbl(GetSetting(APPNAME, SETTING, LOGINTERVAL, "3")) * 1000
        RealtimeServerPort = CInt(GetSetting(APPNAME, SETTING, REALTIME_SERVER_PORT, CStr(TRENDSERVER_PORT)))
        MaxLogfileSize = CSng(GetSetting(APPNAME, SETTING, MAX_LOGFILE_SIZE, "0"))

        ' The structure is randomised first and then given its fixed header, function and variable
        ' fields; size comes from Marshal.SizeOf, so it always matches the marshalled layout.
        dris_code.RandomSet(dris)
        dris.header1 = 68 'D
        dris.header2 = 82 'R
        dris.header3 = 73 'I
        dris.header4 = 83 'S
        dris.size = Marshal.SizeOf(dris)
        dris.myfunction = 2
        dris.flags = 0
        dris.alg_number = 1
        dris.var_a = 1
        dris.var_b = 2
        dris.var_c = 3
        dris.var_d = 4
        dris.var_e = 5
        dris.var_f = 6
        dris.var_g = 7
        dris.var_h = 8
        ' The A01 check runs first, and only a 410 result leads to the A04 check; whichever result
        ' came last is stored in ret_code.
        Dim i As Integer = dris_code.DDProtCheck_A01(dris, Nothing)
        If i = 410 Then
            i = dris_code.DDProtCheck_A04(dris, Nothing)
        End If
        dris.ret_code = i
        ' If the licence cannot be read, or its first line lacks TRENDSERVER_LICENSE, the
        ' remainder of the load is skipped: no database, no realtime server, no dongle timer and
        ' no No_Sleep.
        If Not (FileCrypter.ReadEncryptedFile(".\LicenseInfo.txt.cry", FileCrypter.DefaultCryptkey(), LicenseInfoFile)) Then
            'something went wrong...
        Else
            If Not (LicenseInfoFile.Split(vbCrLf)(0).Contains("TRENDSERVER_LICENSE")) Then
                Exit Sub
            End If
            ' The next four licence lines are label:value pairs and the text after the first colon
            ' is used, so a shorter file or a line without a colon throws here; an analogue trend
            ' value of "10" yields 13.
            MaxNrOfClients = LicenseInfoFile.Split(vbCrLf)(1).Split(":")(1)
            MaxNrOfAnalogueTrends = LicenseInfoFile.Split(vbCrLf)(2).Split(":")(1) + 3
            MaxNrOfEvents = LicenseInfoFile.Split(vbCrLf)(3).Split(":")(1)
            SettingsPassword = LicenseInfoFile.Split(vbCrLf)(4).Split(":")(1)

            With ToolStripStatusLabel3
                DatabaseFile_ReInstall(.Text)
            End With

            OpenDbConnection()
            Dim hostName As String
            hostName = Dns.GetHostName()
            Dim ipEntry As IPHostEntry
            ipEntry = Dns.GetHostEntry(hostName)
            LocalIpAddresses = ipEntry.AddressList

            ' A failure building the connection forms is only reported; loading continues with the
            ' realtime server.
            Try
                frmConnect_Moeller1 = New frmConnect_Moeller
                frmConnect_Simatic1 = New frmConnect_Simatic
            Catch ex As Exception
                MsgBox("EasyCom error:" + vbCrLf + ex.Message)
            End Try

            ' The listener accepts at most the licensed number of clients on the configured port.
            RealtimeServer = New clsRealtimeServer(MaxNrOfClients, RealtimeServerPort)

            ' Menus are gated on the access level only when the database opened.
            If DbConnectionOpen Then
                EnableAuthorisation()
            End If


            ' "admin=true" opens the login dialog during start-up.
            If My.Application.CommandLineArgs.Contains("admin=true") Then
                MenuItem_Login_Click(Nothing, Nothing)
            End If

            If My.Application.CommandLineArgs.Contains("nologoff=true") Then
                NoLogOff = True
            End If

            NotifyIcon1.Text = "Data Server " & Instc_Id
            Me.Text = "Data Server / Logger " & Instc_Id & ", Listening @ port " & RealtimeServerPort
            ' Polling starts only on the licensed path; each tick sets its own next interval.
            Tmr_DongleRead.Enabled = True
            No_Sleep()
        End If
    End Sub

    Private Sub frmMain_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim DevicesCount_before As Int32
        Dim DevicesCount_after As Int32
        Dim reader As SQLite.SQLiteDataReader
        Dim Count As Integer
        Dim RegistryKey As Microsoft.Win32.RegistryKey = Nothing
        ' Stays -1 without a database, which leaves DLL_TAGS with a zero-length second dimension.
        Dim MaxTagId As Integer = -1

        ' Without a licence frmMain_Load stopped before the realtime server: the start goes no further.
        If IsNothing(RealtimeServer) Then Exit Sub

        If DbConnectionOpen Then
            DbCommand1.CommandText = "SELECT MAX(mpt_tag_id) FROM taglist"
            reader = DbCommand1.ExecuteReader()
            If reader.Read Then
                MaxTagId = reader.GetInt32(0)
            End If
            reader.Close()
        End If

        If DbConnectionOpen Then
            DbCommand1.CommandText = "SELECT count(*) FROM devices"
            reader = DbCommand1.ExecuteReader()
            If reader.Read Then
                DevicesCount_before = reader.GetInt32(0)
            End If
            reader.Close()
            ' The command text given to RegistryAccess.DeviceTableQuery is executed; the counts
            ' taken around it report a restore only when the table went from empty to filled, for
            ' example 0 before and 3 after.
            RegistryAccess.DeviceTableQuery(DbCommand1.CommandText)
            DbCommand1.ExecuteNonQuery()

            DbCommand1.CommandText = "SELECT count(*) FROM devices"
            reader = DbCommand1.ExecuteReader()
            If reader.Read Then
                DevicesCount_after = reader.GetInt32(0)
            End If
            reader.Close()
            If DevicesCount_before = 0 And DevicesCount_after > 0 Then
                ToolStripStatusLabel3.Text += "Devicetable restored."
            End If

            Dim DeviceId As Int32
            Dim DeviceResource As String
            Dim oLogger As usrDeviceLogger
            ' Ordering by device_id fixes both the tab order and the list index, and the Roaster
            ' registry keys are later matched by that position, not by the id.
            DbCommand1.CommandText = "SELECT device_id,resource,description FROM devices ORDER BY device_id"
            reader = DbCommand1.ExecuteReader()
            Do While reader.Read
                DeviceId = reader.GetInt32(0)
                DeviceResource = reader.GetString(1)

                oLogger = New usrDeviceLogger
                oLogger.Dock = DockStyle.Fill
                oLogger.OpcResource = DeviceResource
                oLogger.Device_ID = DeviceId
                oLogger.TrendingInterval = TrendingInterval
                Dim NewTab As New TabPage
                NewTab.Controls.Add(oLogger)
                ' Count is read before the Add, so the first device gets TabPage1 and tab index 0.
                NewTab.Name = "TabPage" & Device_Loggers.Count + 1
                NewTab.Text = reader.GetString(2)
                NewTab.TabIndex = Device_Loggers.Count
                TabControl1.Controls.Add(NewTab)
                Device_Loggers.Add(oLogger)

            Loop
            reader.Close()

            ' The shrink timer runs every 30 × 60 × 1000 = 1,800,000 ms, and only when the
            ' database is open.
            Tmr_Db_Shrink.Interval = 30 * 60 * 1000
            Tmr_Db_Shrink.Enabled = True

        End If

        Count = Device_Loggers.Count

        ' ReDim creates a new array without keeping the old contents; 2 loggers and a highest tag
        ' id of 40 give 2 by 41 elements, and tag ids serve directly as the index, so they must
        ' lie between 0 and MaxTagId.
        ReDim DLL_TAGS(Count - 1, MaxTagId)

        If DbConnectionOpen Then
        DbCommand1.CommandText = "SELECT mpt_tag_id,mpt_tagname,moeller_address,moeller_eng_ratio,s7_300_address,s7_300_eng_ratio,s7_1200_address,s7_1200_eng_ratio FROM taglist ORDER BY mpt_tag_id"
        reader = DbCommand1.ExecuteReader()
        Do While reader.Read
            ' Each taglist row is copied into every logger's row, so each device has its own
            ' CurrentValue and NewValue for the same tag definitions, with CurrentValue starting
            ' at -999.
            For I As Integer = 0 To Count - 1
                Dim MPTTAG_ID As Int32 = reader.GetInt32(0)
                DLL_TAGS(I, MPTTAG_ID).MPT_Tagname = reader.GetString(1)
                DLL_TAGS(I, MPTTAG_ID).Moeller_Address = reader.GetString(2)
                DLL_TAGS(I, MPTTAG_ID).Moeller_eng_ratio = CSng(reader.GetDouble(3))
                DLL_TAGS(I, MPTTAG_ID).S7_300_Address = reader.GetString(4)
                DLL_TAGS(I, MPTTAG_ID).S7_300_eng_ratio = CSng(reader.GetDouble(5))
                DLL_TAGS(I, MPTTAG_ID).S7_1200_Address = reader.GetString(6)
                DLL_TAGS(I, MPTTAG_ID).S7_1200_eng_ratio = CSng(reader.GetDouble(7))
                DLL_TAGS(I, MPTTAG_ID).CurrentValue = -999
                DLL_TAGS(I, MPTTAG_ID).NewValue = Nothing
            Next
        Loop
        reader.Close()
        End If

        ' Registration comes after ReDim and filling, because ReDim replaced the array object, and
        ' an earlier registration would have handed over the old one.
        RealtimeServer.Register_DLL_TAGS_Source(DLL_TAGS)

        For Each Logger As usrDeviceLogger In Device_Loggers
            Logger.StartInstance()
        Next

        If Device_Loggers.Count > 0 Then
            For I As Integer = 0 To Device_Loggers.Count - 1
                Dim Logger As usrDeviceLogger = Device_Loggers(I)
                ' Roaster keys are numbered from 1 by position in Device_Loggers, and each one
                ' supplies that logger's connection and CPU type.
                RegistryAccess.OpenAndCreateIfNotExist(RegistryKey, RegistryAccess.REGKEY_OPC_SETTINGS & "\\Roaster" & (I + 1))
                Logger.ConnectionType = RegistryKey.GetValue("Connection type")
                Logger.CpuType = RegistryKey.GetValue("CPU type")
            Next
        End If

        ' Simulation mode skips the Connect calls on both connection forms.
        If My.Application.CommandLineArgs.Contains("simulation=true") Then
            SetServerModus(ServerModi.Simulation)
        Else
            frmConnect_Moeller1.Connect()
            frmConnect_Simatic1.Connect()
            SetServerModus(ServerModi.Run_Online)
        End If

        ' Unless nologoff is given, the server starts hidden with only the tray icon showing.
        If Not NoLogOff Then
            Me.Hide()
            NotifyIcon1.Visible = True
        End If


        ' The stored release text is compared with the hex form of the installation id computed
        ' from the physical drive; a match replaces the dongle check.
        If My.Computer.FileSystem.FileExists(FileCrypter.HwReleaseFolder & "Release.cry") Then
            Dim ReadReleaseInfo As String = ""
            FileCrypter.ReadEncryptedFile(FileCrypter.HwReleaseFolder & "Release.cry", FileCrypter.DefaultCryptkey, ReadReleaseInfo)
            Dim CalculatedReleaseInfo As String = FileCrypter.GetInstallation_ID_by_PhysDrive()
            Dim CalculatedReleaseInfo_hex As String = ""
            FileCrypter.StringToHex(CalculatedReleaseInfo, CalculatedReleaseInfo_hex)
            If ReadReleaseInfo = CalculatedReleaseInfo_hex Then
                NoDongleByHwId = True
                ToolStripStatusLabel4.Text = "By HwId"
            End If
        End If
    End Sub

    ''' <summary>
    ''' SetThreadExecutionState returns the previous state, or 0 on failure; frmMain_Load ignores
    ''' the result.
    ''' </summary>
    Private Function No_Sleep() As EXECUTION_STATE
        Return SetThreadExecutionState(EXECUTION_STATE.ES_CONTINUOUS Or EXECUTION_STATE.ES_SYSTEM_REQUIRED Or EXECUTION_STATE.ES_DISPLAY_REQUIRED)
    End Function

    Private Sub frmMain_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        ' Minimising hides the window to the tray, and NotifyIcon1_DoubleClick brings it back.
        If Me.WindowState = FormWindowState.Minimized Then
            Me.Hide()
            NotifyIcon1.Visible = True
        End If
    End Sub

    Private Sub frmMain_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' While the server is busy, closing proceeds only when MenuItem_Exit is enabled: the
        ' server is terminated and both connections dropped, otherwise the close is cancelled;
        ' with no server or an idle one, the form always closes.
        If IsSomething(RealtimeServer) AndAlso Not RealtimeServer.ServerIdle Then
            If MenuItem_Exit.Enabled Then
                RealtimeServer.Terminate()
                frmConnect_Moeller1.Disconnect()
                frmConnect_Simatic1.Disconnect()
            Else
                e.Cancel = True
            End If
        Else
            e.Cancel = False
        End If
    End Sub
    Private Sub frmMain_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Closed
        ' The database closes only after Closing has stopped the server and the connections.
        CloseDbConnection()
    End Sub


#Region "TabControl"
    Private Sub NotifyIcon1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NotifyIcon1.DoubleClick
        Me.Show()
        NotifyIcon1.Visible = False
        Me.WindowState = FormWindowState.Normal
    End Sub

    Private Sub MenuItemExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Exit.Click
        Me.Close()
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        frmConnect_Moeller1.Show()
    End Sub

    Private Sub MenuItem9_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItem9.Click
        frmConnect_Simatic1.Show()
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        ' The dialog shows the interval in seconds, as stored in the registry.
        frmSettings1.NumericUpDown1.Value = TrendingInterval / 1000
        frmSettings1.NumericUpDown2.Value = MaxLogfileSize
        frmSettings1.TextBox5.Text = RealtimeServerPort

        If frmSettings1.ShowDialog() = DialogResult.OK Then
            TrendingInterval = frmSettings1.NumericUpDown1.Value * 1000
            MaxLogfileSize = frmSettings1.NumericUpDown2.Value
            ' The new port is saved, while the running RealtimeServer keeps the port it was
            ' constructed with in frmMain_Load.
            RealtimeServerPort = CInt(frmSettings1.TextBox5.Text)
            SaveSetting(APPNAME, SETTING, LOGINTERVAL, TrendingInterval / 1000)
            SaveSetting(APPNAME, SETTING, MAX_LOGFILE_SIZE, MaxLogfileSize)
            SaveSetting(APPNAME, SETTING, REALTIME_SERVER_PORT, CStr(RealtimeServerPort))
            ' The new interval is pushed to every running logger at once.
            For Each logger As usrDeviceLogger In Device_Loggers
                logger.TrendingInterval = TrendingInterval
            Next
        End If
    End Sub

    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        ' Manual shrink through the same handler as the timer, including its disable and
        ' re-enable.
        Tmr_Db_Shrink_Tick(sender, e)
    End Sub

    Private Sub MenuItem_Login_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Login.Click
        ' Level 0 uses the password from the licence file and level 1 uses a fixed literal.
        LoginForm.RequiredPassword(0) = SettingsPassword
        LoginForm.RequiredPassword(1) = "YOUR_SERVICE_PASSWORD"
        LoginForm.ShowDialog()
        Console.WriteLine("changed level to: " & LoginForm.CurrentAccessLevel.ToString)
    End Sub

    Private Sub MenuItem_Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Logout.Click
        LoginForm.CurrentAccessLevel = tAccessLevel.none
    End Sub

    Private Sub LoginForm_AccessLevelChanged(ByVal NewAccessLevel As Integer) Handles LoginForm.AccessLevelChanged
        EnableAuthorisation()
    End Sub

    ''' <summary>
    ''' All three menus share one test, CurrentAccessLevel &gt;= 0.
    ''' </summary>
    Private Sub EnableAuthorisation()
        MenuItem_Mode.Enabled = LoginForm.CurrentAccessLevel >= 0
        MenuItem_Extra.Enabled = LoginForm.CurrentAccessLevel >= 0
        MenuItem_Logout.Enabled = LoginForm.CurrentAccessLevel >= 0
    End Sub

    ''' <summary>
    ''' All mode checks are cleared and the refresh timer stopped before the chosen mode re-enables
    ''' them; Offline leaves the timer off, so the status labels freeze and the close checks in
    ''' Tmr_ScreenRefresh_Tick do not run.
    ''' </summary>
    Private Sub SetServerModus(ByVal Value As ServerModi)
        Mode_Offline.Checked = False
        Mode_Run_Online.Checked = False
        Mode_Simu.Checked = False
        Tmr_ScreenRefresh.Enabled = False
        CurrentServerModus = Value
        Select Case Value
            Case ServerModi.Offline
                Mode_Offline.Checked = True
            Case ServerModi.Run_Online
                Tmr_ScreenRefresh.Enabled = True
                Mode_Run_Online.Checked = True
            Case ServerModi.Simulation
                Tmr_ScreenRefresh.Enabled = True
                Mode_Simu.Checked = True
        End Select
        For Each oLogger As usrDeviceLogger In Device_Loggers
            ' Loggers trend in every mode except Offline.
            oLogger.Trending_Go = Not (Value = ServerModi.Offline)
            oLogger.CurrentServerMode = Value
        Next
    End Sub

    Private Sub Mode_Run_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mode_Run_Online.Click
        SetServerModus(ServerModi.Run_Online)
    End Sub

    Private Sub Mode_Offline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mode_Offline.Click
        SetServerModus(ServerModi.Offline)
    End Sub

    Private Sub Mode_Simu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mode_Simu.Click
        SetServerModus(ServerModi.Simulation)
    End Sub

    Private Sub RealtimeServer_Message(ByVal value As String) Handles RealtimeServer.Message
        ' Only stored here; the label shows it on the next refresh tick.
        StatusBarText(1) = value
    End Sub

    Private Sub Tmr_ScreenRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tmr_ScreenRefresh.Tick
        ToolStripStatusLabel1.Text = StatusBarText(1)
        ToolStripStatusLabel2.Text = StatusBarText(2)
        ' Closing happens here, on the UI timer, because the server events only set flags.
        If Terminated Or LastClientLoggedOff Then
            Me.Close()
        End If
        If IncorrectSubnet Then
            NotifyIcon1.BalloonTipText = "TCP/IP settings probably incorrect: PC and PLC are not in same subnet"
            NotifyIcon1.ShowBalloonTip(5000)
            ' The flag is cleared after the balloon, so each setting of IncorrectSubnet shows one
            ' balloon.
            IncorrectSubnet = False
        End If
    End Sub

    Private Sub RealtimeServer_Terminated() Handles RealtimeServer.Terminated
        Terminated = True
    End Sub

    Private Sub RealtimeServer_LoginLogoff(ByVal ClientCount As Integer) Handles RealtimeServer.LoginLogoff
        StatusBarText(2) = "Connected: " & ClientCount & " (Max: " & MaxNrOfClients & ")"
        ' Zero clients closes the server unless nologoff was given.
        If ClientCount = 0 And Not NoLogOff Then
            LastClientLoggedOff = True
        End If
    End Sub

    Private Sub MenuItem_About_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_About.Click
        Dim AboutForm As New frmAbout
        AboutForm.ShowDialog()
    End Sub

    Private Sub Tmr_DongleRead_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tmr_DongleRead.Tick
        ' A non-zero result from the previous poll counts as disconnected.
        Dim WasDisconnected As Boolean = Not (dris.ret_code = 0)
        Dim RetCode As Integer
        ' With "xytAB1" or a matching hardware id, no check runs and the A01 success values are
        ' set directly; "xytAB4" does the same for A04.
        If My.Application.CommandLineArgs.Contains("xytAB1") Or NoDongleByHwId Then
            dris.sdsn = 11658
            RealtimeServer.Dongle_ID = DONGLE_VERSION_A01
            RetCode = 0
            dris.ret_code = 0
        ElseIf My.Application.CommandLineArgs.Contains("xytAB4") Then
            dris.sdsn = 11658
            RealtimeServer.Dongle_ID = DONGLE_VERSION_A04
            RetCode = 0
            dris.ret_code = 0
        Else
            RetCode = dris_code.DDProtCheck_A01(dris, Nothing)
            ' Stays "??" unless one of the two checks returns 0.
            RealtimeServer.Dongle_ID = "??"
            If RetCode = 0 Then
                RealtimeServer.Dongle_ID = DONGLE_VERSION_A01
            ElseIf RetCode = 410 Then
                RetCode = dris_code.DDProtCheck_A04(dris, Nothing)
                If RetCode = 0 Then
                    RealtimeServer.Dongle_ID = DONGLE_VERSION_A04
                End If
            End If
            dris.ret_code = RetCode
            ' var_a carries the reconnect marker only on the first success after a failure, and is
            ' reset to 1 on every other checked tick.
            If dris.ret_code = 0 And WasDisconnected Then
                dris.var_a = DONGLE_RECONNECTED
            Else
                dris.var_a = 1
            End If
        End If

        ' A working dongle is polled every 20 s, a failing one every 5 s.
        If dris.ret_code = 0 Then
            Tmr_DongleRead.Interval = 20000
        Else
            Tmr_DongleRead.Interval = 5000
        End If

        ' At most one balloon per tick: the error text first, then an sdsn other than 11658, then
        ' the reconnect notice.
        If Not (dris.ret_code = 0) Then
            NotifyIcon1.BalloonTipText = dris_code.DinkeyDongleErrDesc(dris.ret_code, dris.ext_err)
            NotifyIcon1.ShowBalloonTip(2000)
        ElseIf Not (dris.sdsn = 11658) Then
            NotifyIcon1.BalloonTipText = "Wrong sdsn"
            NotifyIcon1.ShowBalloonTip(2000)
        ElseIf dris.var_a = DONGLE_RECONNECTED Then
            NotifyIcon1.BalloonTipText = "Dongle re-inserted"
            NotifyIcon1.ShowBalloonTip(2000)
        End If
    End Sub
#End Region

#Region "Database maintenance"
    Private Sub Tmr_Db_Shrink_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tmr_Db_Shrink.Tick
        ' Enabling the timer again afterwards restarts its 30-minute count from the end of this
        ' tick.
        Tmr_Db_Shrink.Enabled = False

        If MaxLogfileSize >= 0.1 And 0 Then
            DatabaseSchrink(MaxLogfileSize)
        End If
        Tmr_Db_Shrink.Enabled = True
    End Sub

    ''' <summary>
    ''' Repeats one pass until data plus index size in MB is at most MaxSize_MB: with 150 MB of data
    ''' and 20 MB of index against a limit of 100, each pass deletes rows from the hour after the
    ''' oldest time (oldest 08:00, everything before 09:00), optimises the table and reads the size
    ''' again.
    ''' </summary>
    Private Sub DatabaseSchrink(ByVal MaxSize_MB As Single)
        Dim TableSize As Int64
        Dim IndexSize As Int64
        Dim reader As SQLite.SQLiteDataReader
        If DbConnectionOpen Then
            DbCommand1.CommandText = "SHOW TABLE STATUS FROM DataLogDb1 LIKE 'trenddata'"
            reader = DbCommand1.ExecuteReader()
            If reader.Read Then
                TableSize = reader.GetInt32(6)
                IndexSize = reader.GetInt32(8)
            End If
            reader.Close()

            While (TableSize + IndexSize) / 1024 / 1024 > MaxSize_MB

                DbCommand1.CommandText = "SELECT MIN(time) FROM trenddata"
                reader = DbCommand1.ExecuteReader()
                If reader.Read Then
                    Dim Oldest As String = reader.GetString(0)
                    reader.Close()
                    Dim OldestSortableTime As clsSortableTime = New clsSortableTime(#1/1/1980#, Oldest)
                    Dim HoursToDelete As Double = 1
                    Dim TargetToDeleteTo As New clsSortableTime(OldestSortableTime.DT.AddHours(HoursToDelete), "")
                    DbCommand1.CommandText = "DELETE FROM trenddata WHERE time < @time"
                    DbCommand1.Parameters.AddWithValue("@time", TargetToDeleteTo.TS)
                    DbCommand1.ExecuteNonQuery()
                    ' Clearing the parameters keeps the next pass from adding a second @time.
                    DbCommand1.Parameters.Clear()
                End If
                reader.Close()

                DbCommand1.CommandText = "OPTIMIZE NO_WRITE_TO_BINLOG TABLE trenddata"
                DbCommand1.ExecuteNonQuery()
                DbCommand1.CommandText = "SHOW TABLE STATUS FROM DataLogDb1 LIKE 'trenddata'"
                reader = DbCommand1.ExecuteReader()
                If reader.Read Then
                    TableSize = reader.GetInt32(6)
                    IndexSize = reader.GetInt32(8)
                End If
                reader.Close()
            End While
        End If
    End Sub
    Private Sub Mode_NoStandby_Click(sender As System.Object, e As System.EventArgs) Handles Mode_NoStandby.Click
        ' Toggling the menu check also wakes every logger from standby.
        Mode_NoStandby.Checked = Not (Mode_NoStandby.Checked)
        RealtimeServer_WakeupDatalogger()
    End Sub

    ''' <summary>
    ''' Also runs when the realtime server raises WakeupDatalogger, resetting standby on every
    ''' logger.
    ''' </summary>
    Private Sub RealtimeServer_WakeupDatalogger() Handles RealtimeServer.WakeupDatalogger
        For Each oLogger As usrDeviceLogger In Device_Loggers
            oLogger.Reset_StandbyMode()
        Next
    End Sub

#End Region

    Private Sub MenuItem8_Click(sender As System.Object, e As System.EventArgs) Handles MenuItem8.Click
        frmRoasterCommands.Show()
    End Sub
End Class
