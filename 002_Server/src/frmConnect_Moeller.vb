' Reads roaster connection settings from the registry, keeps one clsEasyCom per Moeller roaster
' and shows each in a list view with its address and online status. A refresh timer calls each
' module's RefreshData, which reads merker memory over easyCOM, writes pending tag values and
' fills that roaster's row of the shared frmMain.DLL_TAGS table. After a failed connect or read, a
' reconnect timer retries Connect unless the server runs in simulation mode. Symbols such as
' "Coffee1.MB23" pick the roaster by the text before the dot and the merker type and number by the
' suffix.
Imports LogServices.Common
Imports System.IO.Ports
Imports LogServices

''' <summary>
''' This class can not address individual merker bits/bytes.
''' So all bits/bytes of all merkers are read at once,
''' so all configured tags are listed here (max 82 bytes) using
''' the continuous bit/byte nrs.
'''</summary>
Public Class frmConnect_Moeller
    ''' <summary>
    ''' Holds clsEasyCom objects in the same order as the rows of ListView1, so index i in one
    ''' matches row i in the other.
    ''' </summary>
    Public RoasterModules As New ArrayList()
    ''' <summary>
    ''' Builds one module and one list row for each registry roaster entry whose CPU type is a
    ''' Moeller type. Entries with other CPU types are skipped, but their DeviceID numbering still
    ''' follows the registry index.
    ''' </summary>
    Public Sub New()
        Dim MyReg As Microsoft.Win32.RegistryKey = Nothing
        Dim NewRoasterModule As clsEasyCom
        Dim NewDevice As ListViewItem
        Dim NrOfRoasters As Integer

        'This call is required by the Windows Form Designer.

        InitializeComponent()

        'Read all roaster objects
        NrOfRoasters = RegistryAccess.NrOfRoasters
        If NrOfRoasters > 0 Then
            For i As Integer = 1 To NrOfRoasters
                ' Opens the key Roaster1 for i = 1, Roaster2 for i = 2 and so on. When the open
                ' call returns True, default roaster values are written into the key before it is
                ' read.
                If RegistryAccess.OpenAndCreateIfNotExist(MyReg, RegistryAccess.REGKEY_OPC_SETTINGS & "\\Roaster" & i) = True Then
                    RegistryAccess.SetDefaultRoaster(MyReg)
                End If
                'aankoppeling bepalen
                Dim CPU_Type As Common.tCpuType = MyReg.GetValue("CPU type")
                ' Only Moeller_ME and Moeller_NT roasters get a clsEasyCom; the key is still
                ' closed below for every i.
                If CPU_Type = Common.tCpuType.Moeller_ME Or CPU_Type = Common.tCpuType.Moeller_NT Then
                    NewRoasterModule = New clsEasyCom()
                    NewRoasterModule.IP_Address = MyReg.GetValue("IP address")
                    Dim Comport As String = MyReg.GetValue("Comport").ToString()
                    ' Drops the first three characters, so a stored "COM3" becomes "3", which is
                    ' then converted to the Integer Comport field.
                    Comport = Comport.Remove(0, 3)
                    NewRoasterModule.Comport = Comport
                    NewRoasterModule.DeviceName = "Coffee" & i.ToString
                    NewRoasterModule.DeviceID = i
                    NewRoasterModule.ConnectionType = MyReg.GetValue("Connection type")
                    ' The module and its list row are added in the same step, which keeps the
                    ' indices used by TimerRefresh_Tick aligned.
                    RoasterModules.Add(NewRoasterModule)
                    'create new listview item
                    NewDevice = New ListViewItem
                    NewDevice.Text = NewRoasterModule.DeviceName
                    Select Case NewRoasterModule.ConnectionType
                        Case tConnectionType.Ethernet
                            NewDevice.SubItems.Add(NewRoasterModule.IP_Address)
                            ' A failed address check sets a global flag and does not stop the
                            ' module from being added.
                            If Not GlobalsCommon.Verify_Ip_Address(NewRoasterModule.IP_Address) Then
                                GlobalsCommon.IncorrectSubnet = True
                            End If
                        Case tConnectionType.Serial
                            NewDevice.SubItems.Add("COM" & NewRoasterModule.Comport.ToString)
                    End Select
                    ' This third column is the status cell that TimerRefresh_Tick later overwrites
                    ' with Online or Offline.
                    NewDevice.SubItems.Add("n.a.")
                    ListView1.Items.Add(NewDevice)
                End If
                MyReg.Close()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Hides the form and cancels the close, so the form object and its timers stay alive.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        'Don't close will simply reappear on the Taskbar
        Me.Visible = False
        'Prevent the form from actually closing
        e.Cancel = True
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Connect()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Disconnect()
    End Sub

    ''' <summary>
    ''' Tries each disconnected module in list order. At the first one that still fails, the
    ''' reconnect timer is armed and the loop stops, so later modules wait for the next timer tick.
    ''' </summary>
    Public Sub Connect()
        For Each Roaster As clsEasyCom In RoasterModules
            If Roaster.IsConnected = False Then
                Roaster.Connect()
            End If
            If Roaster.IsConnected = False Then
                TimerReconnect.Enabled = True
                Exit For
            End If
        Next
    End Sub
    Public Sub Disconnect()
        For Each Roaster As clsEasyCom In RoasterModules
            Roaster.Disconnect()
        Next
    End Sub

    Public Function GetValueBySymbol(Symbol As String) As String
        GetValueBySymbol = "-1"
        For Each Roaster As clsEasyCom In RoasterModules
            ' The first roaster whose name and "." appear anywhere in the symbol wins, so
            ' "Coffee10.MB23" is roaster 10's, not roaster 1's. "-1" is returned when none matches.
            If Symbol.ToLower.Contains(Roaster.DeviceName.ToLower & ".") Then
                GetValueBySymbol = Roaster.MoellerSymbol_ToValue(Symbol)
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Each tick refreshes every module once and sets the status column of the matching row. Any
    ''' offline module arms the reconnect timer.
    ''' </summary>
    Private Sub TimerRefresh_Tick(sender As Object, e As EventArgs) Handles TimerRefresh.Tick
        Dim device As clsEasyCom
        If RoasterModules.Count > 0 Then
            For i As Integer = 0 To RoasterModules.Count - 1
                device = DirectCast(RoasterModules(i), clsEasyCom)
                device.RefreshData()
                If device.IsConnected Then
                    ListView1.Items(i).SubItems(2).Text = "Online"
                Else
                    ListView1.Items(i).SubItems(2).Text = "Offline"
                    TimerReconnect.Enabled = True
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Wraps one easyCOM handle to a roaster PLC, caches its merker bytes and bits, and converts
    ''' between merker symbols and string values.
    ''' </summary>
    Public Class clsEasyCom
        Private ComHandle As Integer
        Private ComError As Integer
        Public IsConnected As Boolean
        Public DeviceName As String
        Public DeviceID As Integer
        <CLSCompliant(False)>
        Public ConnectionType As tConnectionType
        Public IP_Address As String
        Public Comport As Integer
        ''' <summary>
        ''' Starts False, so the first RefreshData reads the bits, the next one reads the bytes, and
        ''' so on in turn.
        ''' </summary>
        Private ToggleBitsAndBytes As Boolean
        Private Const FIRST_MERKERBYTE_NR As Integer = 15
        Private Const LAST_MERKERBYTE_NR As Integer = 96
        Private Const FIRST_MERKERBIT_NR As Integer = 1
        Private Const LAST_MERKERBIT_NR As Integer = 96
        Private Const READ_BYTES As Integer = 17
        Private Const READ_BITS As Integer = 4
        Private Const NET_ID As Integer = 0
        Private Const WRITE_BITS As Integer = 4
        Private Const WRITE_BYTES As Integer = 17

        ''' <summary>
        ''' Holds merker bytes 15 to 96, where byte n sits at index n - 15: 82 bytes, indices 0 to
        ''' 81.
        ''' </summary>
        Private rawMerkerBytes(LAST_MERKERBYTE_NR - FIRST_MERKERBYTE_NR) As Byte
        ''' <summary>
        ''' Thirteen bytes are allocated, but the bit read fills only (96 - 1 + 1) \ 8 = 12 of them.
        ''' </summary>
        Private rawMerkerBits(12) As Byte
        ''' <summary>
        ''' Holds temperature samples from about the last 10 seconds for CalculateRoR.
        ''' </summary>
        Private ror_queue As New Queue(Of ror_record)

        ''' <summary>
        ''' Opens either the Ethernet or the serial port, depending on ConnectionType. IsConnected
        ''' is set only when easyCOM returns 0. A failure leaves IsConnected unchanged and keeps the
        ''' error code in ComError.
        ''' </summary>
        Public Sub Connect()
            easyCOM.MC_Set_UserWaitingTime(10)
            Select Case ConnectionType
                Case tConnectionType.Ethernet
                    ComError = easyCOM.MC_Open_EthernetPort(ComHandle, IP_Address, 10001, 19200, True)
                    If ComError = 0 Then IsConnected = True
                Case tConnectionType.Serial
                    ComError = easyCOM.MC_Open_ComPort(ComHandle, Comport, 9600)
                    If ComError = 0 Then IsConnected = True
            End Select
        End Sub

        ''' <summary>
        ''' IsConnected is cleared whatever the close call returns.
        ''' </summary>
        Public Sub Disconnect()
            Select Case ConnectionType
                Case tConnectionType.Ethernet
                    ComError = easyCOM.MC_Close_EthernetPort(ComHandle)
                Case tConnectionType.Serial
                    ComError = easyCOM.MC_Close_ComPort(ComHandle)
            End Select
            IsConnected = False
        End Sub

        ''' <summary>
        ''' Each call reads either the byte block or the bit block, never both, so each cache is
        ''' refreshed every second call. Any read error disconnects the module. After that, every
        ''' tag of this roaster is either written or read back from the caches.
        ''' </summary>
        Public Sub RefreshData()
            If IsConnected And ToggleBitsAndBytes Then
                'EN71 gebruikt start_register = 15, stop_register 96
                ComError = easyCOM.MC_Read_Object_Value(ComHandle, NET_ID, READ_BYTES, FIRST_MERKERBYTE_NR, LAST_MERKERBYTE_NR - FIRST_MERKERBYTE_NR + 1, rawMerkerBytes(0))
                If ComError <> 0 Then Disconnect()
            End If
            If IsConnected And Not ToggleBitsAndBytes Then
                'EN71 gebruikt start_bit=0, stop_bit = 95
                ComError = easyCOM.MC_Read_Object_Value(ComHandle, NET_ID, READ_BITS, 0, (LAST_MERKERBIT_NR - FIRST_MERKERBIT_NR + 1) \ 8, rawMerkerBits(0))
                If ComError <> 0 Then Disconnect()
            End If
            ' The flip happens even when not connected, so the alternation keeps going across
            ' reconnects.
            ToggleBitsAndBytes = Not ToggleBitsAndBytes
            If IsConnected Then
                ' Covers tag slots 0 to 85 of row DeviceID - 1, so DeviceID 1 uses row 0.
                For i = 0 To 85
                    ' A tag with a pending value is written and not read back on this call. Its
                    ' CurrentValue changes only on a later call. If the write throws or the PLC
                    ' refuses it, NewValue stays set and the write is tried again.
                    If Not IsNothing(frmMain.DLL_TAGS(DeviceID - 1, i).NewValue) Then
                        Value_ToMoellerSymbol(frmMain.DLL_TAGS(DeviceID - 1, i).Moeller_Address, frmMain.DLL_TAGS(DeviceID - 1, i).NewValue)
                        If ComError = 0 Then frmMain.DLL_TAGS(DeviceID - 1, i).NewValue = Nothing
                    Else
                        frmMain.DLL_TAGS(DeviceID - 1, i).LastUpdate = Now
                        ' The dot is prefixed so an address such as "MB23" becomes ".MB23" and
                        ' matches the suffix search in MoellerSymbol_ToValue.
                        frmMain.DLL_TAGS(DeviceID - 1, i).CurrentValue = MoellerSymbol_ToValue("." & frmMain.DLL_TAGS(DeviceID - 1, i).Moeller_Address)
                        If frmMain.DLL_TAGS(DeviceID - 1, i).Moeller_eng_ratio <> 1.0 Then
                            ' Scales the raw value by the tag's ratio and rounds to two decimals.
                            ' For example, a raw 1234 with ratio 0.1 becomes 123.4.
                            frmMain.DLL_TAGS(DeviceID - 1, i).CurrentValue = Math.Round((CType(frmMain.DLL_TAGS(DeviceID - 1, i).CurrentValue, Double) * frmMain.DLL_TAGS(DeviceID - 1, i).Moeller_eng_ratio), 2)  '2 decimalen
                        End If
                    End If
                Next
                CalculateRoR()
            End If
        End Sub

        ''' <summary>
        ''' Derives a rate of rise from tag 81 and stores it as text in tag 78 of the same roaster.
        ''' When the temperature is 0.1 or below, the queue is left as it is and "0.00" is stored.
        ''' </summary>
        Private Sub CalculateRoR()
            Dim CurrentTemperature As Single
            Dim CurrentTime As DateTime
            Dim TimeOldest As Double
            Dim TemperatureRise As Double
            Dim Ror As Single

            'get current values
            CurrentTemperature = (frmMain.DLL_TAGS(DeviceID - 1, 81).CurrentValue * 0.1)
            CurrentTime = frmMain.DLL_TAGS(DeviceID - 1, 81).LastUpdate
            Ror = 0.0
            'only create ror
            If CurrentTemperature > 0.1 Then


                'make a new entry
                Dim NewRor As New ror_record(CurrentTemperature, CurrentTime)
                'add current temperature to the queue
                ror_queue.Enqueue(NewRor)
                'remove oldest temperature
                While ((NewRor.ticks - ror_queue.Peek.ticks) / TimeSpan.TicksPerSecond) > 10
                    ' The sample just added has age zero and is never removed, so the queue is not
                    ' empty when Peek is called afterwards.
                    ror_queue.Dequeue()
                End While
                'calculate Ror °C/min over the last 10 seconds
                TemperatureRise = NewRor.Temperature - ror_queue.Peek.Temperature
                ' Measures the time from the oldest sample left in the queue to the newest, at
                ' most about 10 seconds.
                TimeOldest = (NewRor.ticks - ror_queue.Peek.ticks) / TimeSpan.TicksPerSecond
                If TimeOldest > 0.0 Then
                    ' Rise per second times 30 gives the rise per half minute. For example, 5.0
                    ' degrees over 10 seconds gives 5.0 / 10 * 30 = 15.00.
                    Ror = (TemperatureRise / TimeOldest * 30.0) '*60 (sec to minutes) /2 (ror * 1/2min)
                Else
                    Ror = 0.0
                End If
            End If
            frmMain.DLL_TAGS(DeviceID - 1, 78).CurrentValue = Ror.ToString("F2")
        End Sub

        ''' <summary>
        ''' The suffixes are checked in the order .MD, .MW, .MB and then .M. This order matters
        ''' because ".M" also matches the other three. The last match in the string is used, and the
        ''' digits after it become MerkerRef.
        ''' </summary>
        Public Function MoellerSymbol_ToValue(Symbol As String) As String
            'Φ21.MB23 .M = merker .MB = merkerbyte .MW = merkerword  .MD= merkerdword
            Dim MerkerRef As Integer
            Dim Position As Integer
            ' The String result is "-999" when no suffix is found.
            MoellerSymbol_ToValue = -999
            Position = Symbol.LastIndexOf(".MD")
            If Position >= 0 Then
                ' For example, in "Coffee1.MD5" the ".MD" is at position 7, so removing 10
                ' characters leaves "5".
                MerkerRef = Symbol.Remove(0, Position + 3)
                MoellerSymbol_ToValue = DINT_From_bytes(MerkerRef)
            Else
                Position = Symbol.LastIndexOf(".MW")
                If Position >= 0 Then
                    MerkerRef = Symbol.Remove(0, Position + 3)
                    MoellerSymbol_ToValue = INT_From_bytes(MerkerRef)
                Else
                    Position = Symbol.LastIndexOf(".MB")
                    If Position >= 0 Then
                        MerkerRef = Symbol.Remove(0, Position + 3)
                        ' Merker byte 23 is read from index 23 - 15 = 8.
                        MoellerSymbol_ToValue = rawMerkerBytes(MerkerRef - FIRST_MERKERBYTE_NR)
                    Else
                        Position = Symbol.LastIndexOf(".M")
                        If Position >= 0 Then
                            MerkerRef = Symbol.Remove(0, Position + 2)
                            MoellerSymbol_ToValue = BOOL_From_bytes(MerkerRef)
                        Else
                            'error address
                            'error unknown type
                        End If
                    End If
                End If
            End If
        End Function

        ''' <summary>
        ''' Writes one value to the PLC and leaves the result code in ComError, which RefreshData
        ''' checks to decide whether to clear the pending value. When no suffix matches, ComError
        ''' keeps the value from the previous call.
        ''' </summary>
        Public Sub Value_ToMoellerSymbol(Symbol As String, NewValue As String)
            'Φ21.MB23 .M = merker .MB = merkerbyte .MW = merkerword  .MD= merkerdword
            Dim MerkerRef As Integer
            Dim Position As Integer
            Dim Bytebuffer(3) As Byte
            Position = Symbol.LastIndexOf(".MD")
            If Position >= 0 Then
                MerkerRef = Symbol.Remove(0, Position + 3)
                Bytebuffer = BitConverter.GetBytes(Convert.ToInt32(NewValue))
                ' Double word k starts at merker byte (k - 1) * 4 + 1, so MD5 writes 4 bytes
                ' starting at byte 17, in BitConverter byte order.
                ComError = easyCOM.MC_Write_Object_Value(ComHandle, NET_ID, WRITE_BYTES, (MerkerRef - 1) * 4 + 1, 4, Bytebuffer(0))
            Else
                Position = Symbol.LastIndexOf(".MW")
                If Position >= 0 Then
                    MerkerRef = Symbol.Remove(0, Position + 3)
                    Bytebuffer = BitConverter.GetBytes(Convert.ToInt16(NewValue))
                    ComError = easyCOM.MC_Write_Object_Value(ComHandle, NET_ID, WRITE_BYTES, (MerkerRef - 1) * 2 + 1, 2, Bytebuffer(0))
                Else
                    Position = Symbol.LastIndexOf(".MB")
                    If Position >= 0 Then
                        ' A merker byte is addressed by its own number, with no offset.
                        MerkerRef = Symbol.Remove(0, Position + 3)
                        Bytebuffer(0) = CByte(NewValue)
                        ComError = easyCOM.MC_Write_Object_Value(ComHandle, NET_ID, WRITE_BYTES, MerkerRef, 1, Bytebuffer(0))
                    Else
                        Position = Symbol.LastIndexOf(".M")
                        If Position >= 0 Then
                            MerkerRef = Symbol.Remove(0, Position + 2)
                            ' "true" in any case, or any text starting with "1", sets the bit;
                            ' everything else clears it.
                            If NewValue.ToLower = "true" Or NewValue.ToLower.StartsWith("1") Then
                                Bytebuffer(0) = 1
                            Else
                                Bytebuffer(0) = 0
                            End If
                            ComError = easyCOM.MC_Write_Object_Value(ComHandle, NET_ID, WRITE_BITS, MerkerRef, 1, Bytebuffer(0))
                        Else
                            'error address
                            'error unknown type
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Finds the cache index of the first byte of double word Ref. MD5 starts at byte 17, which
        ''' is index 17 - 15 = 2. Four bytes from there are read as an Int32 in the machine's
        ''' BitConverter byte order.
        ''' </summary>
        Private Function DINT_From_bytes(Ref As Integer) As Long
            Dim Position As Integer
            'de laagste waarde is 15!
            'first get correct byte references
            Position = (Ref - 1) * 4 - FIRST_MERKERBYTE_NR + 1
            Return BitConverter.ToInt32(rawMerkerBytes, Position)
        End Function

        ''' <summary>
        ''' Word Ref starts at merker byte (Ref - 1) * 2 + 1. So MW10 starts at byte 19, which is
        ''' index 4, and two bytes from there are read as an Int16.
        ''' </summary>
        Private Function INT_From_bytes(Ref As Integer) As Integer
            Dim Position As Integer
            'de laagste waarde is 15!
            Position = (Ref - 1) * 2 - FIRST_MERKERBYTE_NR + 1
            Return BitConverter.ToInt16(rawMerkerBytes, Position)
        End Function

        ''' <summary>
        ''' Bit numbers start at 1. For example, M10 gives byte 1 and bit 1, so mask 2 is tested
        ''' against rawMerkerBits(1).
        ''' </summary>
        Private Function BOOL_From_bytes(Ref As Integer) As Boolean
            Dim CurrentByte As Integer
            Dim CurrentBit As Integer
            CurrentByte = (Ref - 1) \ 8
            CurrentBit = (Ref - 1) - (CurrentByte * 8)
            Return (rawMerkerBits(CurrentByte) And (2 ^ CurrentBit)) > 0
        End Function

        ''' <summary>
        ''' Pairs a temperature with the tick count of its sample time, which is what CalculateRoR
        ''' uses to measure age and elapsed seconds.
        ''' </summary>
        Public Class ror_record

            Public ticks As Long
            Public Temperature As Single
            Public Sub New(NewTemperature As Single, Timestamp As DateTime)
                ticks = Timestamp.Ticks
                Temperature = NewTemperature
            End Sub
        End Class

    End Class

    ''' <summary>
    ''' The timer is disabled first, so a failed Connect arms it again for exactly one more retry.
    ''' </summary>
    Private Sub TimerReconnect_Tick(sender As Object, e As EventArgs) Handles TimerReconnect.Tick
        TimerReconnect.Enabled = False
        If Not GlobalsCommon.CurrentServerModus = GlobalsCommon.ServerModi.Simulation Then
            Connect()
        End If
    End Sub
End Class
