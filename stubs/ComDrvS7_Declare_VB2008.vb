''' <summary>
''' Stand-in for the ComDrvS7 driver for the Simatic S7, which cannot be had here: the driver's
''' functions as frmConnect_Simatic calls them, over the in-memory PLC of plcstub.c (libplcstub.so,
''' mapped from "ComDrvS7.dll" by a dllmap line in Server.exe.config; see the Makefile). Only
''' 127.0.0.1 or localhost opens; other addresses and Simatic NET fail. The open, connect and read
''' calls return 1 and set Err to 0 on success. Area 68 is a data block, kept in the PLC's
''' big-endian byte order. A ByRef buffer parameter takes the first element of a buffer and passes
''' the whole buffer.
''' </summary>
Module ComDrvS7_Declare_VB2008
    Declare Sub MPI6_ActivateComDrvS7 Lib "ComDrvS7.dll" (ByVal Licensee As String, ByVal Serial As String, ByVal Key As String)
    Declare Function MPI6_OpenTcpIp Lib "ComDrvS7.dll" (ByRef Handle As Integer, ByVal Server As String, ByVal Slot As Integer, ByRef Err As UShort) As Integer
    Declare Function MPI6_OpenTcpIp_S71200 Lib "ComDrvS7.dll" (ByRef Handle As Integer, ByVal Server As String, ByRef Err As UShort) As Integer
    Declare Function MPI6_Open_SimaticNet Lib "ComDrvS7.dll" (ByRef Handle As Integer, ByRef Err As UShort) As Integer
    Declare Function MPI6_Open_NetLinkPro_TCP_SelectBaud Lib "ComDrvS7.dll" (ByRef Handle As Integer, ByVal Server As String, ByVal Slot As Byte, ByVal HighestAddr As Byte, ByVal ProfibusMode As Short, ByVal BaudCode As UShort, ByRef Err As UShort) As Integer
    Declare Function MPI6_Open_NetLinkPro_TCP_AutoBaud Lib "ComDrvS7.dll" (ByRef Handle As Integer, ByVal Server As String, ByVal Slot As Byte, ByVal HighestAddr As Byte, ByRef Err As UShort) As Integer
    Declare Function MPI6_ConnectToPLC Lib "ComDrvS7.dll" (ByRef Handle As Integer, ByVal MpiAddr As Byte, ByRef Err As UShort) As Integer
    Declare Function MPI6_CloseCommunication Lib "ComDrvS7.dll" (ByRef Handle As Integer, ByRef Err As UShort) As Integer
    Declare Function MPI6_ReadByte Lib "ComDrvS7.dll" (ByVal Handle As Integer, ByVal Area As Integer, ByVal Offset As Integer, ByRef Buffer As Byte, ByVal Count As Integer, ByVal DbNr As Integer, ByRef Err As UShort) As Integer
    Declare Sub MPI_A_RealFromByteBuffer Lib "ComDrvS7.dll" (ByRef Value As Single, ByRef Buffer As Byte)
    Declare Sub MPI_A_IntFromByteBuffer Lib "ComDrvS7.dll" (ByRef Value As Short, ByRef Buffer As Byte)
    ''' <summary>
    ''' Count words from Buffer, each stored high byte first. Written receives the number of bytes.
    ''' </summary>
    Declare Function MPI6_WriteWord Lib "ComDrvS7.dll" (ByVal Handle As Integer, ByVal Area As Byte, ByVal Offset As Integer, ByRef Buffer As UShort, ByVal Count As Integer, ByVal DbNr As Integer, ByRef Written As UShort) As Integer
    Declare Function MPI6_WriteByte Lib "ComDrvS7.dll" (ByVal Handle As Integer, ByVal Area As Byte, ByVal Offset As Integer, ByRef Buffer As Byte, ByVal Count As Integer, ByVal DbNr As Integer, ByRef Written As UShort) As Integer
End Module
