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
    Private Shared SavedPort As String

    Private Shared Sub SetIpAddress(ByVal RoasterNr As Integer, ByVal Address As String)
        Dim RK As RegistryKey = Nothing
        RegistryAccess.OpenAndCreateIfNotExist(RK, RegistryAccess.REGKEY_OPC_SETTINGS & "\\Roaster" & RoasterNr)
        RK.SetValue("IP address", Address)
        RK.Close()
    End Sub

    ''' <summary>Pumps the timers until Condition holds or Seconds have passed.</summary>
    Private Shared Function WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Double = 5) As Boolean
        Return PumpUntil(Condition, Seconds)
    End Function

    ''' <summary>
    ''' ServerHarness.StartBehindLicence with a free realtime server port in the settings (a stopped
    ''' realtime server leaves its listener bound to its port until the process ends), after the
    ''' link forms of an earlier start, still polling, are disposed.
    ''' </summary>
    Private Shared Function Start() As frmMain
        If frmConnect_Simatic1 IsNot Nothing Then frmConnect_Simatic1.Dispose()
        If frmConnect_Moeller1 IsNot Nothing Then frmConnect_Moeller1.Dispose()
        SavedPort = GetSetting("MeltavikLogServerV5", "Settings", "RealtimeServerPort", "9105")
        SaveSetting("MeltavikLogServerV5", "Settings", "RealtimeServerPort", CStr(FreeLoopbackPort()))
        Return ServerHarness.StartBehindLicence()
    End Function

    ''' <summary>
    ''' ServerHarness.Stop_, the port setting back as it was, and the two link forms disposed:
    ''' closing only hides them, and their refresh and reconnect timers would poll on into the next test.
    ''' </summary>
    Private Shared Sub StopWithLinks(ByVal Main As frmMain)
        SaveSetting("MeltavikLogServerV5", "Settings", "RealtimeServerPort", SavedPort)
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
        Dim Main As frmMain = Start()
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
            frmMain.DLL_TAGS(0, 22).NewValue = "1"   ' intake_open_cmd, DB2.DBX45.6
            Assert.True(WaitFor(Function() CDbl(frmMain.DLL_TAGS(0, 78).CurrentValue) = 123.4 AndAlso
                                    CStr(frmMain.DLL_TAGS(0, 58).CurrentValue) = "215" AndAlso
                                    CStr(frmMain.DLL_TAGS(0, 22).CurrentValue) = "True"))
            Assert.Equal(215S, ReadDbWord(18))
            Assert.Equal(&H40S, ReadDbWord(44) And &H40S)   ' DB2 byte 45, bit 6
            Assert.StartsWith("Online:", Link.ListView1.Items(0).SubItems(2).Text)
            Assert.Equal("Offline", Link.ListView1.Items(1).SubItems(2).Text)

            ' A failed read leaves roaster 1 offline, and each reconnect opens its link again: the
            ' driver's handles do not pile up, and another link still opens.
            For N As Integer = 1 To 20
                Roaster1.isConnected = 0
                Link.Connect()
            Next
            Assert.True(Plc.OpenTcpIp_S71200())
            Plc.Disconnect()

            ' Once the second PLC answers (here at 127.0.0.1), the reconnect timer connects it.
            Link.TimerReconnect.Interval = 100
            Roaster2.IP_Address = "127.0.0.1"
            Assert.True(WaitFor(Function() Roaster2.isConnected <> 0))
        Finally
            StopWithLinks(Main)
        End Try
    End Sub

    <Fact>
    Public Sub SimaticTimeConversions_AndSymbolDecoding_GiveTheValuesTheirCommentsState()
        Dim Overflow As Boolean = False
        Assert.Equal(65535US, frmConnect_Simatic.Int16_To_UShort(-1, Overflow))
        Assert.Equal(&H8000US, frmConnect_Simatic.Int16_To_UShort(-32768, Overflow))
        Assert.False(Overflow)
        Assert.Equal(0US, frmConnect_Simatic.Int16_To_UShort(32768, Overflow))
        Assert.True(Overflow)
        Overflow = False
        Assert.Equal(&HFFFFFFFFUI, frmConnect_Simatic.Int32_To_UInteger(-1, Overflow))
        Assert.Equal(0UI, frmConnect_Simatic.Int32_To_UInteger(&H80000000L, Overflow))
        Assert.True(Overflow)

        Assert.Equal(&H200US, frmConnect_Simatic.S5_Time_To_UShort("S5T#2s"))
        Assert.Equal(&H1600US, frmConnect_Simatic.S5_Time_To_UShort("T#1m"))
        Assert.Equal(&H1100US, frmConnect_Simatic.S5_Time_To_UShort("T#10050ms"))   ' 1005 rounds to 100
        Assert.Equal("S5T#2s", frmConnect_Simatic.UShort_To_S5_Time(&H200))
        Assert.Equal("S5T#1m", frmConnect_Simatic.UShort_To_S5_Time(&H1600))
        Assert.Equal(5400000UI, frmConnect_Simatic.IEC_Time_To_UInteger("T#1h30m"))
        Assert.Equal(90250UI, frmConnect_Simatic.IEC_Time_To_UInteger("T#1m30s250ms"))
        Assert.Equal("T#1h30m", frmConnect_Simatic.UInteger_To_IEC_Time(5400000))
        Assert.Equal("T#1d2s5ms", frmConnect_Simatic.UInteger_To_IEC_Time(86402005))
        Assert.Equal("T#0ms", frmConnect_Simatic.UInteger_To_IEC_Time(0))
        Assert.Equal(214, frmConnect_Simatic.GetNumericFractionFromString("DB2.DBW14"))
        Assert.Equal(-1, frmConnect_Simatic.GetNumericFractionFromString("DBW"))

        ' The symbols read the last PLC read (big-endian) at the offset after the last marker.
        Dim Comm As New frmConnect_Simatic.clsSimaticCom
        Comm.Buffer(14) = &H4 : Comm.Buffer(15) = &HD2
        Comm.Buffer(16) = &HFF : Comm.Buffer(17) = &HFE
        Comm.Buffer(44) = 8
        Array.Copy(BitConverter.GetBytes(12.5F).Reverse.ToArray, 0, Comm.Buffer, 20, 4)
        Array.Copy(BitConverter.GetBytes(13.5F).Reverse.ToArray, 0, Comm.Buffer, 24, 4)
        Assert.Equal("1234", Comm.SimaticSymbol_ToValue("DB2.DBW14"))
        Assert.Equal("-2", Comm.SimaticSymbol_ToValue("Coffee1.DB2.DBW16"))
        Assert.Equal("True", Comm.SimaticSymbol_ToValue("DB2.DBX44.3"))
        Assert.Equal("False", Comm.SimaticSymbol_ToValue("DB2.DBX44.2"))
        Assert.Equal("12", Comm.SimaticSymbol_ToValue("DB2.DBD20"))
        Assert.Equal("14", Comm.SimaticSymbol_ToValue("DB2.DBD24"))
        Assert.Equal("-999", Comm.SimaticSymbol_ToValue("MW10"))
        Assert.Equal("-999", Comm.SimaticSymbol_ToValue(Nothing))

        ' With ten roasters, a symbol of roaster 10 reads roaster 10's buffer, not roaster 1's.
        ServerHarness.ConfigureRoasters(Enumerable.Repeat(tCpuType.S7_1200, 10).ToArray)
        Using Link As New frmConnect_Simatic
            CType(Link.RoasterModules(9), frmConnect_Simatic.clsSimaticCom).Buffer(15) = 10
            Assert.Equal("10", Link.GetValueBySymbol("Coffee10.DB2.DBW14"))
            Assert.Equal("0", Link.GetValueBySymbol("Coffee1.DB2.DBW14"))
        End Using
    End Sub

    <Fact>
    Public Sub MoellerLink_ReadsMerkers_WritesNewValues_RateOfRiseFromTag81_RetriesAnOtherAddress()
        ServerHarness.ConfigureRoasters({tCpuType.Moeller_ME, tCpuType.Moeller_NT})
        SetIpAddress(2, OtherAddress)
        Dim Main As frmMain = Start()
        Try
            Dim Link As frmConnect_Moeller = frmConnect_Moeller1
            Dim Roaster1 As frmConnect_Moeller.clsEasyCom = Link.RoasterModules(0)
            Dim Roaster2 As frmConnect_Moeller.clsEasyCom = Link.RoasterModules(1)
            Assert.True(Roaster1.IsConnected)
            Assert.False(Roaster2.IsConnected)
            Assert.True(Link.TimerReconnect.Enabled)

            ' Another link to the same PLC sets temperature_moeller (.MW28) and intake_open (.M4).
            Dim Plc As New frmConnect_Moeller.clsEasyCom With {.IP_Address = "127.0.0.1", .ConnectionType = tConnectionType.Ethernet}
            Plc.Connect()
            Plc.Value_ToMoellerSymbol(".MW28", "0")
            Plc.Value_ToMoellerSymbol(".M4", "True")
            frmMain.DLL_TAGS(0, 58).NewValue = "215"   ' sp_air_temperature, .MW17
            Assert.True(WaitFor(Function() CStr(frmMain.DLL_TAGS(0, 81).CurrentValue) = "0" AndAlso
                                    CStr(frmMain.DLL_TAGS(0, 10).CurrentValue) = "True" AndAlso
                                    CStr(frmMain.DLL_TAGS(0, 58).CurrentValue) = "215"))
            Dim H As Integer, Word(1) As Byte
            easyCOM.MC_Open_EthernetPort(H, "127.0.0.1", 10001, 19200, True)
            easyCOM.MC_Read_Object_Value(H, 0, 17, 33, 2, Word(0))   ' MW17 is merker bytes 33 and 34
            easyCOM.MC_Close_EthernetPort(H)
            Assert.Equal(215S, BitConverter.ToInt16(Word, 0))
            Assert.Equal("Online", Link.ListView1.Items(0).SubItems(2).Text)
            Assert.Equal("Offline", Link.ListView1.Items(1).SubItems(2).Text)

            ' Tag 81 (tenths of a degree) rises from 200.0 to 210.0: tag 78 is the rise per half minute.
            Plc.Value_ToMoellerSymbol(".MW28", "2000")
            Assert.True(WaitFor(Function() CStr(frmMain.DLL_TAGS(0, 81).CurrentValue) = "2000"))
            Dim T0 As Date = frmMain.DLL_TAGS(0, 81).LastUpdate
            Plc.Value_ToMoellerSymbol(".MW28", "2100")
            Assert.True(WaitFor(Function() CStr(frmMain.DLL_TAGS(0, 81).CurrentValue) = "2100"))
            Dim RoR As Double = 10 / (frmMain.DLL_TAGS(0, 81).LastUpdate - T0).TotalSeconds * 30
            Assert.InRange(CDbl(frmMain.DLL_TAGS(0, 78).CurrentValue), RoR - 0.01, RoR + 0.01)
            Plc.Disconnect()

            ' Once the second PLC answers (here at 127.0.0.1), the reconnect timer connects it.
            Link.TimerReconnect.Interval = 100
            Roaster2.IP_Address = "127.0.0.1"
            Assert.True(WaitFor(Function() Roaster2.IsConnected))
        Finally
            StopWithLinks(Main)
        End Try
    End Sub

    <Fact>
    Public Sub MoellerSymbols_DecodeEachMerkerType_OfTheRoasterNamedInThem()
        ' Roaster 10, a Moeller too, is never read (another address): its merkers stay 0.
        ServerHarness.ConfigureRoasters({tCpuType.Moeller_ME}.Concat(Enumerable.Repeat(tCpuType.S7_1200, 8)).Concat({tCpuType.Moeller_ME}).ToArray)
        For N As Integer = 2 To 10
            SetIpAddress(N, OtherAddress)
        Next
        Dim Main As frmMain = Start()
        Try
            ' Merkers outside the taglist's (bytes 15 to 58, bits 1 to 64), written by another link.
            Dim Plc As New frmConnect_Moeller.clsEasyCom With {.IP_Address = "127.0.0.1", .ConnectionType = tConnectionType.Ethernet}
            Plc.Connect()
            Plc.Value_ToMoellerSymbol(".MD20", "-123456")   ' merker bytes 77 to 80
            Plc.Value_ToMoellerSymbol(".MB90", "200")
            Plc.Value_ToMoellerSymbol(".M70", "1")
            Plc.Value_ToMoellerSymbol(".M71", "TRUE")
            Plc.Value_ToMoellerSymbol(".M72", "yes")
            Plc.Disconnect()
            Dim Link As frmConnect_Moeller = frmConnect_Moeller1
            Assert.True(WaitFor(Function() Link.GetValueBySymbol("Coffee1.MD20") = "-123456" AndAlso
                                    Link.GetValueBySymbol("Coffee1.M70") = "True"))
            Assert.Equal("200", Link.GetValueBySymbol("coffee1.MB90"))
            Assert.Equal("True", Link.GetValueBySymbol("Coffee1.M71"))
            Assert.Equal("False", Link.GetValueBySymbol("Coffee1.M72"))
            Assert.Equal("-999", Link.GetValueBySymbol("Coffee1.X7"))
            Assert.Equal("-1", Link.GetValueBySymbol("Coffee2.MW10"))
            Assert.Equal("0", Link.GetValueBySymbol("Coffee10.MB90"))
        Finally
            StopWithLinks(Main)
        End Try
    End Sub
End Class
