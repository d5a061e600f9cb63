''' <summary>
''' Stand-in for the Moeller easyCOM driver, which cannot be had here: the driver's functions as
''' frmConnect_Moeller calls them, over the in-memory PLC of plcstub.c (libplcstub.so, mapped from
''' "easyCOM.dll" by a dllmap line in Server.exe.config; see the Makefile). Only 127.0.0.1 or
''' localhost opens; other addresses and COM ports fail. 0 means success.
''' A ByRef Byte parameter takes the first element of a buffer and passes the whole buffer.
''' </summary>
Module easyCOM
    Declare Function MC_Set_UserWaitingTime Lib "easyCOM.dll" (ByVal Time As Integer) As Integer
    Declare Function MC_Open_EthernetPort Lib "easyCOM.dll" (ByRef Handle As Integer, ByVal IP As String, ByVal Port As Integer, ByVal Baudrate As Integer, ByVal Wait As Boolean) As Integer
    Declare Function MC_Open_ComPort Lib "easyCOM.dll" (ByRef Handle As Integer, ByVal Port As Integer, ByVal Baudrate As Integer) As Integer
    Declare Function MC_Close_EthernetPort Lib "easyCOM.dll" (ByVal Handle As Integer) As Integer
    Declare Function MC_Close_ComPort Lib "easyCOM.dll" (ByVal Handle As Integer) As Integer
    ''' <summary>
    ''' Object 17: merker bytes from byte number Index. Object 4: merker bits, Index and Length in
    ''' bytes of the bit image (byte 0 holds M1 to M8).
    ''' </summary>
    Declare Function MC_Read_Object_Value Lib "easyCOM.dll" (ByVal Handle As Integer, ByVal NetId As Integer, ByVal Obj As Integer, ByVal Index As Integer, ByVal Length As Integer, ByRef Buffer As Byte) As Integer
    ''' <summary>
    ''' Object 17: merker bytes from byte number Index. Object 4: merker bit number Index (M1 to M96)
    ''' is set when Buffer is not 0.
    ''' </summary>
    Declare Function MC_Write_Object_Value Lib "easyCOM.dll" (ByVal Handle As Integer, ByVal NetId As Integer, ByVal Obj As Integer, ByVal Index As Integer, ByVal Length As Integer, ByRef Buffer As Byte) As Integer
End Module
