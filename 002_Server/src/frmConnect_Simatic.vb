' Reads each roaster's PLC settings from the registry, builds one clsSimaticCom module for each
' S7-300 or S7-1200 roaster and lists it in a status view, then keeps those links connected and
' exchanges data through them. TimerRefresh drives the cycle. On each tick, RefreshData runs for
' every module; it reads a data block into that module's Buffer and then, for each tag, either
' copies a decoded value into the shared frmMain.DLL_TAGS table or writes a pending value out of
' it, using DeviceID - 1 as the device index. A lost link is shown as Offline and arms
' TimerReconnect, whose tick calls Connect again unless the server runs in simulation mode. Shared
' helpers convert between integers, S5 timer words and IEC time strings.
Imports LogServices
Imports LogServices.Common

Public Class frmConnect_Simatic
    ''' <summary>
    ''' Holds the modules in the same order as the ListView1 rows added with them, so index N means
    ''' the same roaster in both; TimerRefresh_Tick relies on that match, and this list is filled
    ''' only in the constructor.
    ''' </summary>
    Public RoasterModules As New ArrayList

    ''' <summary>
    ''' Activates the driver before any module exists, then makes one module and one list row for
    ''' each qualifying roaster found in the registry.
    ''' </summary>
    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()


        '-----------------------------------------------------------------------------------------------
        '   initialize the com program
        '-----------------------------------------------------------------------------------------------
        ComDrvS7_Declare_VB2008.MPI6_ActivateComDrvS7("YOUR_LICENSEE", "YOUR_SERIAL", "YOUR_LICENSE_KEY")


        ' One key variable is reused for every roaster and closed at the end of each pass.
        Dim reg_Roaster As Microsoft.Win32.RegistryKey = Nothing
        Dim NrOfRoasters As Integer = RegistryAccess.NrOfRoasters
        'Scan registry for devices
        If NrOfRoasters > 0 Then
            ' Roasters are numbered from 1, so RoasterNr becomes DeviceID and DeviceID - 1 later
            ' indexes DLL_TAGS; with zero roasters the list stays empty.
            For RoasterNr = 1 To NrOfRoasters
                'check if the right key is there
                If RegistryAccess.OpenAndCreateIfNotExist(reg_Roaster, RegistryAccess.REGKEY_OPC_SETTINGS & "\\Roaster" & RoasterNr) Then
                    'If we create a new fresh machine than set default values.
                    RegistryAccess.SetDefaultRoaster(reg_Roaster)
                End If

                ' Roasters of any other CPU type get neither a module nor a list row.
                Dim CpuType As tCpuType = CInt(reg_Roaster.GetValue("CPU type"))

                If CpuType = tCpuType.S7_300 Or CpuType = tCpuType.S7_1200 Then
                    '-----------------------------------------------------------------------------------------------
                    '   SIMATIC COMMUNICATION
                    '-----------------------------------------------------------------------------------------------
                    '   communication variables
                    '-----------------------------------------------------------------------------------------------
                    Dim SimaticComm As New clsSimaticCom
                    SimaticComm.IP_Address = CStr(reg_Roaster.GetValue("IP address"))
                    ' The stored port name must have three characters before its number: "COM3"
                    ' becomes 3, which the serial list row turns back into "COM3". A value shorter
                    ' than three characters makes Remove throw.
                    Dim Comport As String = reg_Roaster.GetValue("Comport").ToString
                    Comport = Comport.Remove(0, 3)
                    SimaticComm.Comport = CInt(Comport)
                    ' This name is the prefix GetValueBySymbol looks for: Coffee2 answers symbols
                    ' containing "coffee2." in any letter case.
                    SimaticComm.DeviceName = "Coffee" & RoasterNr.ToString
                    SimaticComm.DeviceID = RoasterNr
                    SimaticComm.ConnectionType = reg_Roaster.GetValue("Connection type")
                    SimaticComm.CpuType = CpuType
                    Me.RoasterModules.Add(SimaticComm)

                    'create listview itme for server scanning
                    Dim DeviceItem As New ListViewItem

                    DeviceItem.Text = SimaticComm.DeviceName
                    ' Subitem 1 shows the address. The "n.a." status added below lands at subitem
                    ' 2, which TimerRefresh_Tick overwrites on every tick.
                    Select Case SimaticComm.ConnectionType
                        Case tConnectionType.Ethernet, tConnectionType.Async, tConnectionType.Sync
                            DeviceItem.SubItems.Add(SimaticComm.IP_Address)

                            ' A failed Verify_Ip_Address check only raises the IncorrectSubnet
                            ' flag; the module is still kept and connected.
                            If Verify_Ip_Address(SimaticComm.IP_Address) = False Then
                                IncorrectSubnet = True
                            End If

                        Case tConnectionType.Serial
                            DeviceItem.SubItems.Add("COM" & SimaticComm.Comport.ToString)
                    End Select

                    DeviceItem.SubItems.Add("n.a.")

                    Me.ListView1.Items.Add(DeviceItem)

                End If

                reg_Roaster.Close()

            Next RoasterNr
        End If
    End Sub

    ''' <summary>
    ''' Closing only hides the form. Its modules, timers and open links stay alive, so Connect,
    ''' Disconnect and GetValueBySymbol still work after the user closes it.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        Me.Visible = False
        e.Cancel = True 'this keeps the form from closing
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Connect()
        Exit Sub
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Disconnect()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Walks the modules in order and skips those already connected, so repeated calls only retry
    ''' broken links. It stops at the first module that fails and arms TimerReconnect; modules after
    ''' it wait for the next reconnect tick.
    ''' </summary>
    Public Sub Connect()
        For Each Comm As clsSimaticCom In Me.RoasterModules
            If Not Comm.isConnected Then

                ' A link that a failed read left open is closed before it is opened again.
                Comm.Disconnect()
                ' Ethernet opens a direct TCP link chosen by CPU type. Serial, or any other type,
                ' gets no open call before Connect.
                Select Case Comm.ConnectionType
                    Case tConnectionType.Ethernet
                        If Comm.CpuType = tCpuType.S7_300 Then
                            Comm.OpenTcpIp()
                        Else
                            If Comm.CpuType = tCpuType.S7_1200 Then
                                Comm.OpenTcpIp_S71200()
                            End If
                        End If

                    Case tConnectionType.Async
                        ' Async uses a fixed baud of 187500 with ProfibusMode off; Sync uses
                        ' 1500000 with ProfibusMode on.
                        Comm.OpenNetlinkPro(False, True, 187500, 31)

                    Case tConnectionType.Sync
                        Comm.OpenNetlinkPro(True, True, 1500000, 31)

                End Select

                Comm.Connect()

                If Not Comm.isConnected Then
                    Me.TimerReconnect.Enabled = True
                    Exit For
                End If

            End If
        Next Comm

    End Sub

    ''' <summary>
    ''' Each module's Disconnect skips the close call when nothing was opened, but it still clears
    ''' both flags.
    ''' </summary>
    Public Sub Disconnect()
        For Each Comm As clsSimaticCom In Me.RoasterModules
            Comm.Disconnect()
        Next Comm
    End Sub

    ''' <summary>
    ''' Returns "-1" when no roaster name occurs in the symbol. Matching is a case-insensitive
    ''' substring test of the name and the "." after it, and the first hit wins. So "Coffee1."
    ''' does not match a symbol containing "Coffee10.".
    ''' </summary>
    Public Function GetValueBySymbol(ByVal Symbol As String) As String
        Dim ReturnValue As String = "-1"

        For Each SimaticComm As clsSimaticCom In Me.RoasterModules
            ' Example: "Coffee2.DB2.DBW10" matches module Coffee2, whose decoder reads the word at
            ' byte 10 of its own Buffer, so the result is only as fresh as that module's last
            ' RefreshData.
            If Symbol.ToLower.Contains(SimaticComm.DeviceName.ToLower & ".") Then
                ReturnValue = SimaticComm.SimaticSymbol_ToValue(Symbol)
                Exit For
            End If
        Next SimaticComm

        Return ReturnValue
    End Function

    'contains the simatic cycles that fills the static array in the mainform
    Private Sub TimerRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerRefresh.Tick
        'loop through each Roaster defined in the registry
        If Me.RoasterModules.Count > 0 Then
            ' RoasterNr selects both the module and its ListView1 row, which the constructor added
            ' in the same order.
            For RoasterNr = 0 To Me.RoasterModules.Count - 1
                'Typecast each comm
                Dim SimaticComm As clsSimaticCom
                SimaticComm = CType(Me.RoasterModules.Item(RoasterNr), clsSimaticCom)
                'Refresh data from the PLC
                SimaticComm.RefreshData()

                'update the status listview
                If SimaticComm.isConnected Then
                    ' Shows the value RefreshData stored for tag 3 of this device, so a read on
                    ' this tick is reflected at once.
                    Me.ListView1.Items.Item(RoasterNr).SubItems.Item(2).Text = "Online:" & frmMain.DLL_TAGS(SimaticComm.DeviceID - 1, 3).CurrentValue
                Else 'Pc is not connected to the PLC
                    Me.ListView1.Items.Item(RoasterNr).SubItems.Item(2).Text = "Offline"
                    TimerReconnect.Enabled = True
                End If
            Next RoasterNr
        End If
    End Sub

    Private Sub TimerReconnect_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerReconnect.Tick
        ' Disabling first makes each reconnect attempt one-shot; Connect or the next offline
        ' refresh tick arms it again. In simulation mode no link is attempted, and RefreshData
        ' feeds simulated values instead.
        TimerReconnect.Enabled = False
        If CurrentServerModus <> ServerModi.Simulation Then
            Connect()
        End If

    End Sub

#Region "Simatic S5 support functions"
    ''' <summary>
    ''' Negative values map to their 16-bit two's complement. Hex(-1) is "FFFFFFFF", and its last
    ''' four digits give 65535; -32768 gives &amp;H8000. Above 32767 it returns 0 with Overflow set.
    ''' Overflow is only ever set to True, so callers must start it at False.
    ''' </summary>
    <CLSCompliant(False)> Public Shared Function Int16_To_UShort(ByVal value As Integer, ByRef Overflow As Boolean) As UInt16
        If value >= -32768 And value < 0 Then
            Return Convert.ToUInt16(Hex(value).Substring(4, 4), &H10)
        ElseIf value >= 0 And value <= 32767 Then
            Return CUShort(value)
        Else
            Overflow = True
            Return 0
        End If
    End Function

    ''' <summary>
    ''' This works like the 16-bit version. Hex of a negative Long has 16 digits and the last eight
    ''' are kept, so -1 gives &amp;HFFFFFFFF. Above &amp;H7FFFFFFF it returns 0 with Overflow set.
    ''' </summary>
    <CLSCompliant(False)> Public Shared Function Int32_To_UInteger(ByVal value As Long, ByRef Overflow As Boolean) As UInteger
        If value >= -2147483648 And value < 0 Then
            Return Convert.ToUInt32(Hex(value).Substring(8, 8), &H10)
        ElseIf value >= 0 And value <= &H7FFFFFFF Then
            Return CUInt(value)
        Else
            Overflow = True
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Packs a time string into an S5 timer word: a three-digit BCD count in the low 12 bits and a
    ''' time-base code in bits 12-13. An optional "S5" prefix is removed first, so both "S5T#20s"
    ''' and "T#20s" are accepted.
    ''' </summary>
    <CLSCompliant(False)> Public Shared Function S5_Time_To_UShort(ByVal S5_Time As String) As UInt16
        Dim Base As Object
        Dim Number As UInteger

        If S5_Time.StartsWith("S5") Then
            S5_Time = S5_Time.Remove(0, 2)
        End If

        ' Milliseconds become tens of milliseconds, the finest base. CUInt rounds the Double
        ' quotient to the nearest integer, with halves going to the even neighbour.
        Number = CUInt(IEC_Time_To_UInteger(S5_Time) / 10)
        Base = 1
        ' Each pass trades one digit of precision for a tenfold base until the count fits in three
        ' digits. Example: 12340 ms gives 1234, which scales down to 123 with base 10.
        While Number > 999
            Base = Base * 10
            Number = CUInt(Number / 10)
        End While

        ' The count's decimal digits are read as hex, which yields BCD. Base 1 adds 0, base 10
        ' adds &H1000 and base 100 adds &H2000; base 1000 falls to Case Else and adds &H3000.
        ' Example: "S5T#20s" gives 2000 tens, then base 10 with 200, so the result is &H1200.
        Select Case Base
            Case 1
                Return CUShort(0 + Convert.ToUInt16(Number.ToString, &H10))
            Case 10
                Return CUShort(&H1000 + Convert.ToUInt16(Number.ToString, &H10))
            Case 100
                Return CUShort(&H2000 + Convert.ToUInt16(Number.ToString, &H10))
            Case Else
                Return CUShort(&H3000 + Convert.ToUInt16(Number.ToString, &H10))
        End Select
    End Function

    <CLSCompliant(False)> Public Shared Function UShort_To_S5_Time(ByVal TimeDecimal As UInt16) As String
        ' Bits 12-13 give the base code and the low 12 bits are printed as hex and parsed as
        ' decimal to undo the BCD. Example: &H1200 gives base 1 and 200, so 200 × 100 = 20000 ms,
        ' returned as "S5T#20s". A nibble above 9 prints as a letter, and the decimal parse then
        ' throws.
        Dim Base As Object = (TimeDecimal And &H3000) >> 12
        Dim Number As Object = Convert.ToUInt16((TimeDecimal And &HFFF).ToString("X"), 10)
        Dim TimeAsDecimal As UInteger

        Select Case Base
            Case 0
                TimeAsDecimal = 10 * Number
            Case 1
                TimeAsDecimal = 100 * Number
            Case 2
                TimeAsDecimal = 1000 * Number
            Case Else
                TimeAsDecimal = 10000 * Number
        End Select

        Return "S5" & frmConnect_Simatic.UInteger_To_IEC_Time(TimeAsDecimal)

    End Function


    ''' <summary>
    ''' Sums every digit run times the unit that follows it. Example: "T#1m30s" gives 60000 + 30000
    ''' = 90000 ms. Characters such as "T" and "#" reset the run without adding anything.
    ''' </summary>
    <CLSCompliant(False)> Public Shared Function IEC_Time_To_UInteger(ByVal IEC_Time As String) As UInteger
        Dim Number As String = ""
        Dim ReturnValue As UInteger = 0

        For i = IEC_Time.ToCharArray.GetLowerBound(0) To IEC_Time.ToCharArray.GetUpperBound(0)
            If IsNumeric(IEC_Time.ToCharArray()(i)) Then
                Number = Number & IEC_Time.ToCharArray()(i)
            Else
                If Number.Length > 0 Then
                    ' "ms" must be tested before "m" and "s"; otherwise "500ms" would count as 500
                    ' minutes.
                    If IEC_Time.Substring(i).ToLower.StartsWith("ms") Then
                        ReturnValue = ReturnValue + CDbl(Number)
                    ElseIf IEC_Time.Substring(i).ToLower.StartsWith("s") Then
                        ReturnValue = ReturnValue + (CDbl(Number) * 1000)
                    ElseIf IEC_Time.Substring(i).ToLower.StartsWith("m") Then
                        ReturnValue = ReturnValue + (CDbl(Number) * 60 * 1000)
                    ElseIf IEC_Time.Substring(i).ToLower.StartsWith("h") Then
                        ReturnValue = ReturnValue + (CDbl(Number) * 60 * 60 * 1000)
                    ElseIf IEC_Time.Substring(i).ToLower.StartsWith("d") Then
                        ReturnValue = ReturnValue + (CDbl(Number) * 24 * 60 * 60 * 1000)
                    End If
                End If
                ' The run is cleared at every non-digit. A run followed by an unknown letter, or
                ' one ending the string as in "T#500", therefore adds nothing.
                Number = ""
            End If
        Next i
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Splits milliseconds into days, hours, minutes, seconds and ms by repeated subtraction and
    ''' prints only the nonzero parts. Example: 90500 becomes "T#1m30s500ms", and 3600000 becomes
    ''' "T#1h".
    ''' </summary>
    <CLSCompliant(False)> Public Shared Function UInteger_To_IEC_Time(ByVal TimeDecimal As UInteger) As String
        Dim Days As Integer = 0
        Dim Hours As Integer = 0
        Dim Minutes As Integer = 0
        Dim Seconds As Integer = 0
        Dim MSeconds As Integer = 0

        'Calculate each "days" accumulated in ms
        While TimeDecimal >= 86400000
            Days += 1
            TimeDecimal -= 86400000
        End While

        While TimeDecimal >= 3600000
            Hours += 1
            TimeDecimal -= 3600000
        End While

        While TimeDecimal >= 60000
            Minutes += 1
            TimeDecimal -= 60000
        End While

        While TimeDecimal >= 1000
            Seconds += 1
            TimeDecimal -= 1000
        End While

        MSeconds = CInt(TimeDecimal)

        Dim ReturnValue As String = "T#"
        If Days > 0 Then
            ReturnValue = ReturnValue & CStr(Days) & "d"
        End If
        If Hours > 0 Then
            ReturnValue = ReturnValue & Hours & "h"
        End If
        If Minutes > 0 Then
            ReturnValue = ReturnValue & Minutes & "m"
        End If
        If Seconds > 0 Then
            ReturnValue = ReturnValue & Seconds & "s"
        End If
        ' A zero input still yields "T#0ms" rather than a bare "T#".
        If MSeconds > 0 Or (Days = 0 And Hours = 0 And Minutes = 0 And Seconds = 0 And MSeconds = 0) Then
            ReturnValue = ReturnValue & MSeconds & "ms"
        End If

        Return ReturnValue
    End Function

    ''' <summary>
    ''' Joins every digit in the string, wherever it sits. Example: "DB2.DBW10" gives 210. It
    ''' returns -1 when the string is empty or has no digits.
    ''' </summary>
    Public Shared Function GetNumericFractionFromString(ByVal MyString As String) As Integer
        Dim D As String = ""

        If MyString.Length > 0 Then
            For i = MyString.ToCharArray.GetLowerBound(0) To MyString.ToCharArray.GetUpperBound(0)
                If IsNumeric(MyString.ToCharArray()(i)) Then
                    D = D & MyString.ToCharArray()(i)
                End If
            Next i
        End If

        If D.Length > 0 Then
            Return CInt(D)
        Else
            Return -1
        End If
    End Function

#End Region

    ''' <summary>
    ''' Wraps one PLC link through the driver. An Open call sets MPIHandle and isInitialized,
    ''' Connect sets isConnected, RefreshData reads data block PLC_TARGET_DB_NR into Buffer, and the
    ''' symbol methods decode values from Buffer or write them at byte offsets. MPIHandle,
    ''' ComDrvS7_Error and Ret_Value are shared by all calls, so each result must be used before the
    ''' next driver call.
    ''' </summary>
    Public Class clsSimaticCom
        Public DeviceName As String
        Public DeviceID As Integer
        <CLSCompliant(False)> Public ConnectionType As tConnectionType

        <CLSCompliant(False)> Public CpuType As tCpuType
        Public Comport As Integer
        ''' <summary>
        ''' These Short flags hold -1 when given True, and any If reads a nonzero value as True.
        ''' </summary>
        Public isInitialized As Short
        Public isConnected As Short
        Public IP_Address As String = "192.168.2.199"
        Public SlotNr_PLC As Integer = 2
        Public MPI_Adr_PLC As Integer = 2

        Const NR_OF_BYTES_EXTENDED As Integer = 20
        Const NR_OF_BYTES_READ_STD As Integer = 88

        ''' <summary>
        ''' Indices 0 to 108, enough for the largest read of 88 + 20 = 108 bytes from offset 0. A
        ''' symbol offset past 108 throws IndexOutOfRangeException.
        ''' </summary>
        Public Buffer(108) As Byte

        ''' <summary>
        ''' The data block that RefreshData reads and WriteIntToDb and WriteByteToDb write.
        ''' </summary>
        Public Const PLC_TARGET_DB_NR As Integer = 2
        Private MPIHandle As Integer
        Private ComDrvS7_Error As UShort
        ''' <summary>
        ''' Shared by the connect, read, write and close calls; RefreshData reads it right after a
        ''' write to decide whether to clear NewValue.
        ''' </summary>
        Private Ret_Value As Integer


        ''' <summary>
        ''' IP_Address must not be empty, or Substring throws. A leading digit marks a literal
        ''' address; any other text is resolved by DNS, and the first address listed is used.
        ''' </summary>
        Public Function OpenTcpIp() As Boolean
            ' Open port for communication
            Dim ServerString As String = ""

            'check if the servername is an ip address, or the name of a PLC to be resolved with the dns server
            If IsNumeric(Me.IP_Address.Substring(0, 1)) Then
                ServerString = Me.IP_Address
            Else
                Try
                    Dim IpHostEntry As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(Me.IP_Address)
                    If IpHostEntry.AddressList.Length > 0 Then
                        ServerString = IpHostEntry.AddressList(0).ToString
                    End If
                Catch ex As Exception
                    ' A failed lookup only shows a message. ServerString stays empty, and the open
                    ' call still runs with it.
                    MsgBox(ex.Message, MsgBoxStyle.Information)
                End Try
            End If


            ' Only a driver result of 1 counts as success; isInitialized then tells Disconnect
            ' that there is a link to close.
            If ComDrvS7_Declare_VB2008.MPI6_OpenTcpIp(MPIHandle, ServerString, SlotNr_PLC, ComDrvS7_Error) = 1 Then
                OpenTcpIp = True
                isInitialized = True
            Else
                ' Unable to open port
                OpenTcpIp = False
            End If
        End Function

        ''' <summary>
        ''' Resolves the address as OpenTcpIp does, but uses the S7-1200 open call, which takes no
        ''' slot number and counts any nonzero result as success.
        ''' </summary>
        Public Function OpenTcpIp_S71200() As Boolean
            ' Open port for communication
            Dim ServerString As String = ""

            'check if the servername is an ip address, or the name of a PLC to be resolved with the dns server
            If IsNumeric(Me.IP_Address.Substring(0, 1)) Then
                ServerString = Me.IP_Address
            Else
                Try
                    Dim IpHostEntry As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(Me.IP_Address)
                    If IpHostEntry.AddressList.Length > 0 Then
                        ServerString = IpHostEntry.AddressList(0).ToString
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Information)
                End Try
            End If

            If ComDrvS7_Declare_VB2008.MPI6_OpenTcpIp_S71200(MPIHandle, ServerString, ComDrvS7_Error) <> 0 Then
                OpenTcpIp_S71200 = True
                isInitialized = True
            Else
                ' Unable to open port
                OpenTcpIp_S71200 = False
            End If
        End Function


        ''' <summary>
        ''' Opens through the driver's Simatic Net call, which takes no address; only a result of 1
        ''' counts as success.
        ''' </summary>
        Public Function OpenSimaticNet() As Boolean
            ' Open port for communication
            If ComDrvS7_Declare_VB2008.MPI6_Open_SimaticNet(MPIHandle, ComDrvS7_Error) = 1 Then
                OpenSimaticNet = True
                isInitialized = True
            Else
                ' Unable to open port
                OpenSimaticNet = False
            End If
        End Function

        ''' <summary>
        ''' Resolves IP_Address as OpenTcpIp does, then opens with either a chosen or an automatic
        ''' baud rate. The result stays False unless the driver returns 1.
        ''' </summary>
        Public Function OpenNetlinkPro(ByVal ProfibusMode As Boolean, ByVal SelectBaud As Boolean, ByVal Baudrate As Integer, ByVal HighestAddress As Integer) As Boolean
            ' Open port for communication
            Dim ServerString As String = ""

            'check if the servername is an ip address, or the name of a PLC to be resolved with the dns server
            If IsNumeric(Me.IP_Address.Substring(0, 1)) Then
                ServerString = Me.IP_Address
            Else
                Try
                    Dim IpHostEntry As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(Me.IP_Address)
                    If IpHostEntry.AddressList.Length > 0 Then
                        ServerString = IpHostEntry.AddressList(0).ToString
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Information)
                End Try
            End If

            ' Only 187500 and 1500000 have their own driver codes, 4 and 6; any other rate is sent
            ' as code 4.
            If SelectBaud Then
                Dim Baudrate_Selected As Integer
                Select Case Baudrate
                    Case 187500
                        Baudrate_Selected = 4
                    Case 1500000
                        Baudrate_Selected = 6
                    Case Else
                        Baudrate_Selected = 4
                End Select
                ' CShort passes ProfibusMode to the driver as -1 for True and 0 for False.
                If ComDrvS7_Declare_VB2008.MPI6_Open_NetLinkPro_TCP_SelectBaud(MPIHandle, ServerString, CByte(Me.SlotNr_PLC), CByte(HighestAddress), CShort(ProfibusMode), CUShort(Baudrate_Selected), ComDrvS7_Error) = 1 Then
                    OpenNetlinkPro = True
                    Me.isInitialized = True
                End If
            Else
                If ComDrvS7_Declare_VB2008.MPI6_Open_NetLinkPro_TCP_AutoBaud(MPIHandle, ServerString, CByte(SlotNr_PLC), CByte(HighestAddress), ComDrvS7_Error) = 1 Then
                    OpenNetlinkPro = True
                    Me.isInitialized = True
                End If
            End If

        End Function

        ''' <summary>
        ''' An S7-300 is addressed by MPI_Adr_PLC, and an S7-1200 always by address 1. The link must
        ''' already be opened by one of the Open calls on the same MPIHandle.
        ''' </summary>
        Public Function Connect() As Boolean

            If Me.CpuType = tCpuType.S7_300 Then
                Ret_Value = ComDrvS7_Declare_VB2008.MPI6_ConnectToPLC(MPIHandle, CByte(MPI_Adr_PLC), ComDrvS7_Error)
            Else
                If Me.CpuType = tCpuType.S7_1200 Then
                    Ret_Value = ComDrvS7_Declare_VB2008.MPI6_ConnectToPLC(MPIHandle, CByte(1), ComDrvS7_Error)
                End If
            End If

            ' Any nonzero driver result counts as connected.
            If Ret_Value Then
                isConnected = True
                Return True
            Else
                isConnected = False
                Return False
            End If
        End Function

        ''' <summary>
        ''' Closes only when an Open call has succeeded, but always clears both flags, so Connect
        ''' can reopen the module afterwards.
        ''' </summary>
        Public Function Disconnect() As Boolean
            If isInitialized Then
                Ret_Value = ComDrvS7_Declare_VB2008.MPI6_CloseCommunication(MPIHandle, ComDrvS7_Error)
            End If
            isInitialized = False
            isConnected = False
        End Function

        ''' <summary>
        ''' Runs once per refresh tick. When connected, it reads the block and then either writes or
        ''' reads each of tags 0 to 85 for this device; when not connected, it does nothing unless
        ''' the server is in simulation mode.
        ''' </summary>
        Public Sub RefreshData()
            If Me.isConnected Then

                'we just read all the data in one packet, because this method of communication with the PLC is fast
                If CDbl(frmMain.DLL_TAGS(Me.DeviceID - 1, 57).CurrentValue) >= 550 Then
                    Ret_Value = ComDrvS7_Declare_VB2008.MPI6_ReadByte(MPIHandle, 68, 0, Me.Buffer(0), NR_OF_BYTES_READ_STD + NR_OF_BYTES_EXTENDED, PLC_TARGET_DB_NR, ComDrvS7_Error)
                Else
                    Ret_Value = ComDrvS7_Declare_VB2008.MPI6_ReadByte(MPIHandle, 68, 0, Me.Buffer(0), NR_OF_BYTES_READ_STD, PLC_TARGET_DB_NR, ComDrvS7_Error)
                End If

                ' A nonzero read error marks the link as lost. TimerRefresh_Tick then shows
                ' Offline and arms a reconnect, and Connect closes this link before reopening it.
                If ComDrvS7_Error <> 0 Then
                    isConnected = False
                End If

                If isConnected Then
                    If CpuType = tCpuType.S7_300 Then
                        ' A row with a pending NewValue is written instead of read in this tick,
                        ' so its CurrentValue catches up one tick later, 500 ms on; a write the PLC
                        ' refuses keeps NewValue for the next tick. Written values
                        ' are not scaled by the ratio, so NewValue must already be in PLC units.
                        For RowNr As Integer = 0 To 85
                            If Not IsNothing(frmMain.DLL_TAGS(Me.DeviceID - 1, RowNr).NewValue) Then
                                Value_ToSimaticSymbol(frmMain.DLL_TAGS(Me.DeviceID - 1, RowNr).S7_300_Address, frmMain.DLL_TAGS(Me.DeviceID - 1, RowNr).NewValue)
                                If Ret_Value Then frmMain.DLL_TAGS(Me.DeviceID - 1, RowNr).NewValue = Nothing
                            Else
                                ' LastUpdate is stamped before decoding. Example of scaling: a raw
                                ' word of 1234 with a ratio of 0.1 becomes 123.4, rounded to two
                                ' decimals.
                                frmMain.DLL_TAGS(Me.DeviceID - 1, RowNr).LastUpdate = Now

                                frmMain.DLL_TAGS(Me.DeviceID - 1, RowNr).CurrentValue = SimaticSymbol_ToValue(frmMain.DLL_TAGS(Me.DeviceID - 1, RowNr).S7_300_Address)
                                If frmMain.DLL_TAGS(Me.DeviceID - 1, RowNr).S7_300_eng_ratio <> 1 Then
                                    frmMain.DLL_TAGS(Me.DeviceID - 1, RowNr).CurrentValue = Math.Round(CDbl(frmMain.DLL_TAGS(Me.DeviceID - 1, RowNr).CurrentValue) * frmMain.DLL_TAGS(Me.DeviceID - 1, RowNr).S7_300_eng_ratio, 2)
                                End If
                            End If
                        Next
                    Else
                        If Me.CpuType = tCpuType.S7_1200 Then
                            ' Same per-tag exchange as the S7-300 branch, but using each tag's
                            ' S7_1200 address and ratio.
                            For RowNr As Integer = 0 To 85
                                If Not IsNothing(frmMain.DLL_TAGS(Me.DeviceID - 1, RowNr).NewValue) Then
                                    Value_ToSimaticSymbol(frmMain.DLL_TAGS(Me.DeviceID - 1, RowNr).S7_1200_Address, frmMain.DLL_TAGS(Me.DeviceID - 1, RowNr).NewValue)
                                    If Ret_Value Then frmMain.DLL_TAGS(Me.DeviceID - 1, RowNr).NewValue = Nothing
                                Else
                                    frmMain.DLL_TAGS(Me.DeviceID - 1, RowNr).LastUpdate = Now

                                    frmMain.DLL_TAGS(Me.DeviceID - 1, RowNr).CurrentValue = SimaticSymbol_ToValue(frmMain.DLL_TAGS(Me.DeviceID - 1, RowNr).S7_1200_Address)
                                    If frmMain.DLL_TAGS(Me.DeviceID - 1, RowNr).S7_1200_eng_ratio <> 1 Then
                                        frmMain.DLL_TAGS(Me.DeviceID - 1, RowNr).CurrentValue = Math.Round(CDbl(frmMain.DLL_TAGS(Me.DeviceID - 1, RowNr).CurrentValue) * frmMain.DLL_TAGS(Me.DeviceID - 1, RowNr).S7_1200_eng_ratio, 2)
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            Else
                'No connection to PLC
                If CurrentServerModus = ServerModi.Simulation Then
                    'if simulationmodus is on than send incoming commands to the machine itself
                    If IsSomething(frmMain.DLL_TAGS(Me.DeviceID - 1, 77).NewValue) Then
                        ' In simulation mode, a pending value of tag 77 goes to frmRoasterCommands
                        ' as the command and is then cleared, instead of being written to a PLC.
                        frmRoasterCommands.RoasterCommandAsInteger = CInt(frmMain.DLL_TAGS(Me.DeviceID - 1, 77).NewValue)
                        frmMain.DLL_TAGS(Me.DeviceID - 1, 77).NewValue = Nothing
                    End If
                    SimulationCurve.SimulateOnlineValues(Me.DeviceID)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns "-999" for Nothing or for a symbol without "DBD", "DBW" or "DBX". The offset is
        ''' taken from the text after the last occurrence of the marker and applied to Buffer, so it
        ''' reflects the last read.
        ''' </summary>
        Public Function SimaticSymbol_ToValue(ByVal Symbol As String) As String
            Dim ReturnValue As String = CStr(-999)
            Dim BitAdr As Integer
            Dim ByteAdr As Integer

            If IsNothing(Symbol) Then
                'do nothing
            ElseIf Symbol.LastIndexOf("DBD") >= 0 Then
                Dim Index As Integer = Symbol.LastIndexOf("DBD")
                ' The text after the last "DBD" must be a plain integer: "DB2.DBD20" gives byte
                ' 20, and any other text makes CInt throw.
                ByteAdr = CInt(Symbol.Remove(0, Index + 3))
                Dim fReturnValue As Single
                ComDrvS7_Declare_VB2008.MPI_A_RealFromByteBuffer(fReturnValue, Buffer(ByteAdr))
                ' CInt rounds the real to the nearest integer, with halves going to the even
                ' neighbour, so 12.6 reads as "13" and 2.5 as "2".
                Dim iReturnValue As Integer = CInt(fReturnValue)
                ReturnValue = iReturnValue

            ElseIf Symbol.LastIndexOf("DBW") >= 0 Then
                Dim Index As Integer = Symbol.LastIndexOf("DBW")
                ByteAdr = CInt(Symbol.Remove(0, Index + 3))
                Dim iReturnValue As Short
                'Buffer(Byteadr) is the startadres
                ComDrvS7_Declare_VB2008.MPI_A_IntFromByteBuffer(iReturnValue, Buffer(ByteAdr))
                ReturnValue = iReturnValue

            ElseIf Symbol.LastIndexOf("DBX") >= 0 Then
                Dim Index As Integer = Symbol.LastIndexOf("DBX")
                '136.0 => byteposition =  136
                ByteAdr = CInt(Symbol.Remove(0, Index + 3).Split(CChar("."))(0))
                '136.0 => Bitadres = 0
                BitAdr = CInt(Symbol.Remove(0, Index + 3).Split(CChar("."))(1))

                ' Example: "DB2.DBX36.3" gives byte 36, bit 3 and mask 8; CStr turns the result
                ' into "True" or "False".
                Dim Mask As Integer = 1 << BitAdr

                'returns TRUE if bit adres is 1
                ReturnValue = CStr(CBool(Buffer(ByteAdr) And Mask))
            Else
                'unknown symbol
            End If
            Return ReturnValue
        End Function

        ''' <summary>
        ''' Writes only DBW and DBX symbols; a DBD symbol or an unknown one sends nothing to the
        ''' PLC.
        ''' </summary>
        Public Sub Value_ToSimaticSymbol(ByVal Symbol As String, ByVal NewValue As String)
            Dim BitAdr As Integer
            Dim ByteAdr As Integer

            If IsNothing(Symbol) Then
                'do nothing 
            ElseIf Symbol.LastIndexOf("DBW") >= 0 Then
                Dim Index As Integer = Symbol.LastIndexOf("DBW")
                ByteAdr = CInt(Symbol.Remove(0, Index + 3))
                WriteIntToDb(ByteAdr, CInt(NewValue))


            ElseIf Symbol.LastIndexOf("DBX") >= 0 Then
                Dim Index As Integer = Symbol.LastIndexOf("DBX")
                '136.0 => byteposition =  136
                ByteAdr = CInt(Symbol.Remove(0, Index + 3).Split(CChar("."))(0))
                '136.0 => Bitadres = 0
                BitAdr = CInt(Symbol.Remove(0, Index + 3).Split(CChar("."))(1))
                ' Any value containing "true" in any letter case, or the digit "1", sets the bit,
                ' so "10" sets it too; every other value clears it.
                If NewValue.ToLower.Contains("true") Or NewValue.Contains("1") Then
                    ' The whole byte is written back, so its other seven bits carry what the last
                    ' read left in Buffer. For bit 3, Or 8 sets the bit and And 247 clears it,
                    ' because << binds tighter than Xor.
                    Buffer(ByteAdr) = Buffer(ByteAdr) Or (1 << BitAdr)
                Else
                    Buffer(ByteAdr) = Buffer(ByteAdr) And (255 Xor 1 << BitAdr)
                End If
                WriteByteToDb(ByteAdr, Buffer(ByteAdr))
            Else
                'unknown symbol
            End If
        End Sub

        ''' <summary>
        ''' Writes one 16-bit word to PLC_TARGET_DB_NR at byte DbOffset, converting negative values
        ''' to their two's-complement form first.
        ''' </summary>
        Private Sub WriteIntToDb(ByVal DbOffset As Integer, ByVal NewValue As Integer)
            Dim DbNr As Integer = PLC_TARGET_DB_NR
            Dim WrittenBytes As UShort
            Dim DbTarget As Byte = 68

            Dim Integer2Buffer(0) As UShort
            Dim Overflow As Boolean
            ' A value outside -32768..32767 comes back as 0 with Overflow set, and that 0 is what
            ' gets written.
            Integer2Buffer(0) = Int16_To_UShort(NewValue, Overflow)

            ' The driver result goes to Ret_Value, which RefreshData checks before clearing
            ' NewValue.
            Ret_Value = ComDrvS7_Declare_VB2008.MPI6_WriteWord(MPIHandle, DbTarget, DbOffset, Integer2Buffer(0), 1, DbNr, WrittenBytes)
        End Sub

        ''' <summary>
        ''' NewValue must lie in 0 to 255, or CByte throws; the only caller passes a Buffer byte.
        ''' </summary>
        Private Sub WriteByteToDb(ByVal DbOffset As Integer, ByVal NewValue As Integer)
            Dim DbNr As Integer = PLC_TARGET_DB_NR
            Dim WrittenBytes As UShort
            Dim DbTarget As Byte = 68

            Dim Integer2Buffer(0) As Byte
            Integer2Buffer(0) = CByte(NewValue)


            Ret_Value = ComDrvS7_Declare_VB2008.MPI6_WriteByte(MPIHandle, DbTarget, DbOffset, Integer2Buffer(0), 1, DbNr, WrittenBytes)
        End Sub

    End Class

End Class
