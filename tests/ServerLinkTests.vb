Imports LogServices
Imports LogServices.Common
Imports Microsoft.Win32
Imports Server
Imports Xunit

''' <summary>
''' S8 and S9: the Simatic and Moeller links as frmMain_Shown connects them, over the stand-in PLC
''' (one in-memory PLC for every handle to 127.0.0.1; any other address fails at once, unsent).
''' </summary>
Public Class ServerLinkTests
    ''' <summary>An address the stand-in refuses without any network traffic.</summary>
    Private Const OtherAddress As String = "10.255.255.1"

    Private Shared Sub SetIpAddress(ByVal RoasterNr As Integer, ByVal Address As String)
        Dim RK As RegistryKey = Nothing
        RegistryAccess.OpenAndCreateIfNotExist(RK, RegistryAccess.REGKEY_OPC_SETTINGS & "\\Roaster" & RoasterNr)
        RK.SetValue("IP address", Address)
        RK.Close()
    End Sub

    ''' <summary>Pumps the timers until Condition holds or Seconds have passed.</summary>
    Private Shared Function WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Double = 5) As Boolean
        Dim Until As Date = Now.AddSeconds(Seconds)
        Do Until Condition() OrElse Now > Until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return Condition()
    End Function

    ''' <summary>
    ''' ServerHarness.Stop_, then the two link forms are disposed: closing them only hides them, and
    ''' their refresh and reconnect timers would go on polling into the next test.
    ''' </summary>
    Private Shared Sub StopWithLinks(ByVal Main As frmMain)
        ServerHarness.Stop_(Main)
        frmConnect_Simatic1.Dispose()
        frmConnect_Moeller1.Dispose()
    End Sub

    ''' <summary>A word of DB2 as the PLC holds it, read with the driver's own calls.</summary>
    Private Shared Function ReadDbWord(ByVal Offset As Integer) As Short
        Dim H As Integer, Err As UShort, Buffer(1) As Byte, Value As Short
        ComDrvS7_Declare_VB2008.MPI6_OpenTcpIp_S71200(H, "127.0.0.1", Err)
        ComDrvS7_Declare_VB2008.MPI6_ConnectToPLC(H, 1, Err)
        ComDrvS7_Declare_VB2008.MPI6_ReadByte(H, 68, Offset, Buffer(0), 2, 2, Err)
        ComDrvS7_Declare_VB2008.MPI6_CloseCommunication(H, Err)
        ComDrvS7_Declare_VB2008.MPI_A_IntFromByteBuffer(Value, Buffer(0))
        Return Value
    End Function

    <Fact>
    Public Sub SimaticLink_ReadsScaledTags_WritesNewValues_RetriesAnOtherAddress()
        ServerHarness.ConfigureRoasters({tCpuType.S7_1200, tCpuType.S7_300})
        SetIpAddress(2, OtherAddress)
        Dim Main As frmMain = ServerHarness.StartBehindLicence()
        Try
            Dim Link As frmConnect_Simatic = frmConnect_Simatic1
            Dim Roaster1 As frmConnect_Simatic.clsSimaticCom = Link.RoasterModules(0)
            Dim Roaster2 As frmConnect_Simatic.clsSimaticCom = Link.RoasterModules(1)
            Assert.NotEqual(0S, Roaster1.isConnected)
            Assert.Equal(0S, Roaster2.isConnected)
            Assert.True(Link.TimerReconnect.Enabled)

            ' Another link to the same PLC puts a raw rate of rise (DB2.DBW36, eng ratio 0.1) in it.
            Dim Plc As New frmConnect_Simatic.clsSimaticCom With {.IP_Address = "127.0.0.1", .CpuType = tCpuType.S7_1200}
            Plc.OpenTcpIp_S71200()
            Plc.Connect()
            Plc.Value_ToSimaticSymbol("DB2.DBW36", "1234")
            Plc.Disconnect()
            ' The realtime server sets a written value as text (sp_air_temperature, DB2.DBW18).
            frmMain.DLL_TAGS(0, 58).NewValue = "215"
            Assert.True(WaitFor(Function() CDbl(frmMain.DLL_TAGS(0, 78).CurrentValue) = 123.4 AndAlso
                                    CStr(frmMain.DLL_TAGS(0, 58).CurrentValue) = "215"))
            Assert.Equal(215S, ReadDbWord(18))
            Assert.StartsWith("Online:", Link.ListView1.Items(0).SubItems(2).Text)
            Assert.Equal("Offline", Link.ListView1.Items(1).SubItems(2).Text)

            ' Once the second PLC answers (here at 127.0.0.1), the reconnect timer connects it.
            Link.TimerReconnect.Interval = 100
            Roaster2.IP_Address = "127.0.0.1"
            Assert.True(WaitFor(Function() Roaster2.isConnected <> 0))
        Finally
            StopWithLinks(Main)
        End Try
    End Sub
End Class
