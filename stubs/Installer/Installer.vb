''' <summary>
''' Stand-in for the installer's step that sets up the roasters (the installer is not part of this
''' code). It writes "Nr of roasters" under the PC Link V5 key and, for each roaster, the RoasterN key
''' with the defaults of SetDefaultRoaster, the description "Roaster N", the IP address 127.0.0.1 and
''' the CPU type (a tCpuType name, S7_1200 when left out). Mono keeps the key in ~/.mono/registry.
''' Run: mono Installer.exe 2 S7_300
''' </summary>
Module Installer
    Function Main(ByVal Args() As String) As Integer
        Dim Count As Integer
        Dim CpuType As Common.tCpuType = Common.tCpuType.S7_1200

        If Args.Length < 1 OrElse Not Integer.TryParse(Args(0), Count) OrElse Count < 0 OrElse
           (Args.Length > 1 AndAlso Not [Enum].TryParse(Args(1), True, CpuType)) Then
            Console.WriteLine("Usage: mono Installer.exe <number of roasters> [S7_1200 | S7_300 | Moeller_ME | Moeller_NT]")
            Return 1
        End If

        RegistryAccess.NrOfRoasters = Count
        For i As Integer = 1 To Count
            Dim RK As RegistryKey = Nothing
            RegistryAccess.OpenAndCreateIfNotExist(RK, REGKEY_OPC_SETTINGS & "\\Roaster" & i)
            RegistryAccess.SetDefaultRoaster(RK)
            RK.SetValue("Description", "Roaster " & i, RegistryValueKind.String)
            RK.SetValue("IP address", "127.0.0.1", RegistryValueKind.String)
            RK.SetValue("CPU type", CpuType, RegistryValueKind.DWord)
            RK.Close()
            Console.WriteLine("Roaster{0}: {1}, 127.0.0.1", i, CpuType)
        Next
        Return 0
    End Function
End Module
