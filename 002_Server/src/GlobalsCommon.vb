Imports System.Net
Imports System.Net.NetworkInformation

''' <summary>
''' The Server's globals: its mode, the settings and licence values frmMain reads, the database
''' link all loggers share, and the two PLC link forms.
''' </summary>
Public Module GlobalsCommon
    ''' <summary>
    ''' The device loggers read tag values only in Mode200msec and Mode500msec, so Run_Online and
    ''' Simulation are those two modes and Offline is neither.
    ''' </summary>
    Public Enum ServerModi
        Offline = 0
        Mode200msec = 1
        Run_Online = Mode200msec
        Mode500msec = 2
        Simulation = Mode500msec
    End Enum

    Public CurrentServerModus As ServerModi = ServerModi.Offline
    Public IncorrectSubnet As Boolean

    Public DbConnect1 As New SQLite.SQLiteConnection
    Public DbCommand1 As New SQLite.SQLiteCommand
    Public DbConnectionOpen As Boolean

    Public TrendingInterval As Integer          'ms
    Public RealtimeServerPort As Integer
    Public MaxLogfileSize As Single             'MB
    Public MaxNrOfClients As Integer
    Public MaxNrOfAnalogueTrends As Integer
    Public MaxNrOfEvents As Integer
    Public SettingsPassword As String
    Public LocalIpAddresses As IPAddress()

    Public frmConnect_Moeller1 As frmConnect_Moeller
    Public frmConnect_Simatic1 As frmConnect_Simatic

    ''' <summary>
    ''' True when the PLC's IPv4 address lies in the subnet of one of this PC's own addresses.
    ''' </summary>
    Public Function Verify_Ip_Address(ByVal IP As String) As Boolean
        Dim PlcAddress As IPAddress = Nothing
        If Not IPAddress.TryParse(IP, PlcAddress) Then Return False
        For Each Nic As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces
            For Each Local As UnicastIPAddressInformation In Nic.GetIPProperties.UnicastAddresses
                If Local.Address.AddressFamily = Sockets.AddressFamily.InterNetwork And PlcAddress.AddressFamily = Sockets.AddressFamily.InterNetwork Then
                    Dim Plc() As Byte = PlcAddress.GetAddressBytes
                    Dim Pc() As Byte = Local.Address.GetAddressBytes
                    Dim Mask() As Byte = Local.IPv4Mask.GetAddressBytes
                    Dim Same As Boolean = True
                    For i As Integer = 0 To 3
                        If (Plc(i) And Mask(i)) <> (Pc(i) And Mask(i)) Then Same = False
                    Next
                    If Same Then Return True
                End If
            Next
        Next
        Return False
    End Function

    Public Function IsSomething(ByVal Var As Object) As Boolean
        IsSomething = Not IsNothing(Var)
    End Function
End Module
