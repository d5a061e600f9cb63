' Keeps the roaster count and a server-online flag under a current-user registry key, and builds
' an SQL script that empties the devices table and re-inserts one row for each configured roaster.
' DeviceTableQuery reads NrOfRoasters and opens each numbered roaster subkey through
' OpenAndCreateIfNotExist. It seeds defaults with SetDefaultRoaster only when that subkey had to
' be created. Each property accessor opens the settings key, creating it if absent, and closes it
' after one read or write, so no handle is kept between calls.
Imports Common
Imports Microsoft.Win32
Public Module RegistryAccess
    ''' <summary>
    ''' Key under HKEY_CURRENT_USER, and each roaster has its own subkey beneath it named Roaster1
    ''' to RoasterN.
    ''' </summary>
    Public Const REGKEY_OPC_SETTINGS As String = "Software\\Meltavik Coffee Roasters\\PC Link V5"

    Public Property NrOfRoasters As Integer
        Get
            Dim RK As RegistryKey = Nothing
            OpenAndCreateIfNotExist(RK, REGKEY_OPC_SETTINGS)
            ' The count is written as a string and read back with "0" as the default when absent;
            ' implicit conversion turns a stored "4" into 4.
            Dim NR As Integer = RK.GetValue("Nr of roasters", "0")
            RK.Close()
            Return NR
        End Get
        Set(ByVal value As Integer)
            Dim RK As RegistryKey = Nothing
            OpenAndCreateIfNotExist(RK, REGKEY_OPC_SETTINGS)
            RK.SetValue("Nr of roasters", value.ToString)
            RK.Close()
        End Set
    End Property

    Public Property ServerOnline As Integer
        Get
            Dim RK As RegistryKey = Nothing
            OpenAndCreateIfNotExist(RK, REGKEY_OPC_SETTINGS)
            Dim NR As Integer = RK.GetValue("ServerOnline", "0")
            RK.Close()
            Return NR
        End Get
        Set(ByVal value As Integer)
            Dim RK As RegistryKey = Nothing
            OpenAndCreateIfNotExist(RK, REGKEY_OPC_SETTINGS)
            RK.SetValue("ServerOnline", value.ToString)
            RK.Close()
        End Set
    End Property

    ''' <summary>
    ''' Returns False when the key already existed. Either way RK comes back as a writable handle
    ''' that the caller must close.
    ''' </summary>
    Public Function OpenAndCreateIfNotExist(ByRef RK As RegistryKey, ByVal subkey As String) As Boolean

        RK = Registry.CurrentUser.OpenSubKey(subkey, True)
        OpenAndCreateIfNotExist = False
        If RK Is Nothing Then
            ' The handle from CreateSubKey is closed and the key reopened, so both paths hand back
            ' a handle obtained the same way.
            Registry.CurrentUser.CreateSubKey(subkey, RegistryKeyPermissionCheck.ReadWriteSubTree).Close()
            RK = Registry.CurrentUser.OpenSubKey(subkey, True)
            Return True 'returns true if had to create
        End If
    End Function

    ''' <summary>
    ''' Connection type, CPU type and model are stored as DWORD enum values so they can be read
    ''' straight back into those enums.
    ''' </summary>
    Public Sub SetDefaultRoaster(ByVal DI As RegistryKey)

        DI.SetValue("Description", "[Roaster description]", RegistryValueKind.String)
        DI.SetValue("Connection type", tConnectionType.Ethernet, RegistryValueKind.DWord)
        DI.SetValue("Comport", "COM3", RegistryValueKind.String)
        DI.SetValue("IP address", "192.168.2.180", RegistryValueKind.String)
        DI.SetValue("CPU type", tCpuType.S7_1200, RegistryValueKind.DWord)
        DI.SetValue("Roaster model", tRoasterModel.Unknown, RegistryValueKind.DWord)

    End Sub

    ''' <summary>
    ''' QueryText is an output parameter and is overwritten here, not appended to.
    ''' </summary>
    Public Sub DeviceTableQuery(ByRef QueryText As String)
        Dim dname As String
        Dim dlocation As String
        Dim dnumber As Integer
        Dim NR As Integer
        Dim roasterModel As Integer
        Dim RK As RegistryKey
        Dim CpuModel As tCpuType

        ' erase and recreate database
        QueryText = "DELETE FROM devices;"


        NR = NrOfRoasters

        RK = Nothing


        ' When the count is zero or negative, the script holds only the DELETE statement.
        If NR > 0 Then
            For dnumber = 1 To NR
                If OpenAndCreateIfNotExist(RK, REGKEY_OPC_SETTINGS & "\\Roaster" & dnumber) Then  'Then if new subkey is created and true is returned
                    SetDefaultRoaster(RK)
                End If
                dlocation = ""
                CpuModel = RK.GetValue("CPU type")

                ' Example: roaster 3 with S7_1200 gives resource "Coffee3.simatic". A CPU type not
                ' listed leaves dlocation empty, so that roaster gets no INSERT row.
                Select Case CpuModel
                    Case tCpuType.Moeller_ME
                        dlocation = "Coffee" & dnumber.ToString & ".local"
                    Case tCpuType.Moeller_NT
                        dlocation = "Coffee" & dnumber.ToString & ".net01"
                    Case tCpuType.S7_300, tCpuType.S7_1200
                        dlocation = "Coffee" & dnumber.ToString & ".simatic"
                End Select

                dname = RK.GetValue("Description")


                roasterModel = RK.GetValue("Roaster model")

                If dlocation.Length > 0 Then
                    ' Single quotes in the description are doubled so it stays inside the SQL
                    ' literal, e.g. it's new becomes it''s new.
                    QueryText = QueryText + "INSERT INTO devices(device_id,resource,description,roaster_model_id) VALUES(" & _
                                            dnumber.ToString & ",'" & dlocation & "','" & _
                                            Replace(dname, "'", "''") & "'," & _
                                            roasterModel.ToString & ");"
                End If

                ' Closed on every pass because the next iteration reassigns RK to a new handle.
                RK.Close()
            Next dnumber
        End If

    End Sub
End Module
