Imports System.IO
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Reflection
Imports LogServices
Imports Microsoft.Win32
Imports Server

''' <summary>
''' Takes the Server behind its licence check without a licence file (none is made): frmMain_Load
''' runs as always and stops at the check; a Load handler added here then does what
''' frmMain_Load does after the check, and frmMain_Shown, the timers, the menus and the forms do
''' the rest. It is no start of the product.
''' </summary>
Public Module ServerHarness
    Private Const Flags As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>Writes N roasters under the PC Link V5 key as the installer does, at 127.0.0.1.</summary>
    Public Sub ConfigureRoasters(ByVal CpuTypes() As Common.tCpuType)
        RegistryAccess.NrOfRoasters = CpuTypes.Length
        For N As Integer = 1 To CpuTypes.Length
            Dim RK As RegistryKey = Nothing
            RegistryAccess.OpenAndCreateIfNotExist(RK, RegistryAccess.REGKEY_OPC_SETTINGS & "\\Roaster" & N)
            RegistryAccess.SetDefaultRoaster(RK)
            RK.SetValue("IP address", "127.0.0.1")
            RK.SetValue("CPU type", CpuTypes(N - 1), RegistryValueKind.DWord)
            RK.Close()
        Next
    End Sub

    ''' <summary>
    ''' A new working folder of the test's own for the installed database; the shipped one lies
    ''' beside Server.exe.
    ''' </summary>
    Public Function NewWorkFolder() As String
        DatabaseDefs.DbSrcFolder = Path.GetDirectoryName(GetType(frmMain).Assembly.Location) & Path.DirectorySeparatorChar
        Dim Folder As String = Path.Combine(Path.GetTempPath, "roaster-" & Guid.NewGuid.ToString("N")) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(Folder)
        DatabaseDefs.DbDstFolder = Folder
        Return Folder
    End Function

    ''' <summary>A TCP port on this machine that nothing listens on now.</summary>
    Public Function FreeLoopbackPort() As Integer
        Dim Listener As New Net.Sockets.TcpListener(IPAddress.Loopback, 0)
        Listener.Start()
        FreeLoopbackPort = CType(Listener.LocalEndpoint, IPEndPoint).Port
        Listener.Stop()
    End Function

    ''' <summary>Pumps the window messages until the condition holds or the time is up.</summary>
    Public Function PumpUntil(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Double = 10) As Boolean
        Dim Until As Date = Now.AddSeconds(Seconds)
        Do Until Condition() OrElse Now > Until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return Condition()
    End Function

    Public Function GetPrivate(ByVal Obj As Object, ByVal Name As String) As Object
        Dim F As FieldInfo = Obj.GetType.GetField(Name, Flags)
        If F IsNot Nothing Then Return F.GetValue(Obj)
        Return Obj.GetType.GetProperty(Name, Flags).GetValue(Obj, Nothing)
    End Function

    Public Function CallPrivate(ByVal Obj As Object, ByVal Name As String, ByVal ParamArray Args() As Object) As Object
        Return Obj.GetType.GetMethod(Name, Flags).Invoke(Obj, Args)
    End Function

    ''' <summary>
    ''' Shows the Server's frmMain (its default instance, which the loggers read) with a new
    ''' working folder, behind the licence check; Admin stands for admin=true, whose login is
    ''' given the settings password.
    ''' </summary>
    Public Function StartBehindLicence(Optional ByVal Admin As Boolean = False) As frmMain
        NewWorkFolder()
        Dim Main As frmMain = Server.My.MyProject.Forms.frmMain
        AddHandler Main.Load, Sub() BehindTheCheck(Main, Admin)
        Main.Show()
        Application.DoEvents()
        Return Main
    End Function

    ''' <summary>What frmMain_Load does once a licence has been read.</summary>
    Private Sub BehindTheCheck(ByVal Main As frmMain, ByVal Admin As Boolean)
        MaxNrOfClients = 3
        MaxNrOfAnalogueTrends = 8
        MaxNrOfEvents = 50
        SettingsPassword = "settings"
        DatabaseFile_ReInstall(Main.ToolStripStatusLabel3.Text)
        OpenDbConnection()
        LocalIpAddresses = Dns.GetHostEntry(Dns.GetHostName).AddressList
        frmConnect_Moeller1 = New frmConnect_Moeller
        frmConnect_Simatic1 = New frmConnect_Simatic
        ' A Server that runs beside the tests holds the port of the settings: then any free one.
        If IPGlobalProperties.GetIPGlobalProperties.GetActiveTcpListeners.Any(Function(L) L.Port = RealtimeServerPort) Then
            RealtimeServerPort = FreeLoopbackPort()
        End If
        Main.GetType.GetProperty("RealtimeServer", Flags).SetValue(Main, New RealtimeData.clsRealtimeServer(MaxNrOfClients, RealtimeServerPort), Nothing)
        If DbConnectionOpen Then CallPrivate(Main, "EnableAuthorisation")
        If Admin Then
            Dim Login As LoginForm = GetPrivate(Main, "LoginForm")
            Dim Typist As New Timer With {.Interval = 100, .Enabled = True}
            AddHandler Typist.Tick, Sub()
                                        If Not Login.Visible Then Exit Sub
                                        Typist.Dispose()
                                        Login.TextBox_Password.Text = SettingsPassword
                                        Login.Button_OK.PerformClick()
                                    End Sub
            CallPrivate(Main, "MenuItem_Login_Click", Nothing, Nothing)
        End If
        Main.GetType.GetField("NoLogOff", Flags).SetValue(Main, True)
        Main.Tmr_DongleRead.Enabled = True
        CallPrivate(Main, "SetServerModus", ServerModi.Run_Online)
    End Sub

    ''' <summary>
    ''' File > Exit, then waits until the realtime server has stopped. The process goes on, so the
    ''' link forms that the program's end would stop are disposed here.
    ''' </summary>
    Public Sub Stop_(ByVal Main As frmMain)
        Dim RealtimeServer As RealtimeData.clsRealtimeServer = GetPrivate(Main, "RealtimeServer")
        Main.MenuItem_Exit.PerformClick()
        Dim Until As Date = Now.AddSeconds(5)
        Do While Not RealtimeServer.ServerIdle And Now < Until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Main.Dispose()
        frmConnect_Moeller1.Dispose()
        frmConnect_Simatic1.Dispose()
    End Sub
End Module
