''' <summary>
''' Types that the Server, the Client and this library share: the tag table entry and the
''' enums that the registry and the PLC links store as numbers.
''' </summary>
Public Module Common

    ''' <summary>
    ''' One tag of one device. A Structure, so that a ReDim'd array is ready to use.
    ''' </summary>
    Public Structure MPT
        Public MPT_Tagname As String
        Public CurrentValue As Object
        Public NewValue As Object
        Public LastUpdate As Date
        Public Moeller_Address As String
        Public Moeller_eng_ratio As Single
        Public S7_300_Address As String
        Public S7_300_eng_ratio As Single
        Public S7_1200_Address As String
        Public S7_1200_eng_ratio As Single
    End Structure

    Public Enum tCpuType As Integer
        Moeller_ME = 1
        Moeller_NT = 2
        S7_300 = 3
        S7_1200 = 4
    End Enum

    ''' <summary>
    ''' The registry value "Connection type" holds one of the first four; each of them is also a
    ''' PLC link (plc_ct*), which is what the device logger reads its tag values for.
    ''' </summary>
    Public Enum tConnectionType As Integer
        Ethernet = 1
        plc_ctDll = 1
        Serial = 2
        plc_ctOpc = 2
        Async = 3
        plc_ctOpcHda = 3
        Sync = 4
        plc_ctSps = 4
        sim_ctSql = 5
    End Enum

    Public Enum tRoasterModel As Integer
        Unknown = 0
        CGM = 1
    End Enum

    Public Enum tAccessLevel As Integer
        none = -1
        fulladmin = 4
    End Enum

End Module
