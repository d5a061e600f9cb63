' Wraps a native dongle protection-check library for a .NET program. DRIS is a packed structure
' that mirrors the native parameter block. DDProtCheck_A01 and DDProtCheck_A04 pick the 32- or
' 64-bit DLL by pointer size and pass the structure by reference, so the native call can write
' results back into it. Helper routines fill the block with random bytes, copy it to and from a
' byte array, and read zero-terminated ASCII fields out of it and out of a buffer of fixed-size
' network-user records. Another helper turns a returned error code into a message.
Imports System.Runtime.InteropServices

Module dris_code

	''' <summary>
	''' Operation codes are plain consecutive numbers from 1 to 7, unlike the bit values that
	''' follow.
	''' </summary>
	Public Const PROTECTION_CHECK = 1
	Public Const EXECUTE_ALGORITHM = 2
	Public Const WRITE_DATA_AREA = 3
	Public Const READ_DATA_AREA = 4
	Public Const ENCRYPT_USER_DATA = 5
	Public Const DECRYPT_USER_DATA = 6
	Public Const FAST_PRESENCE_CHECK = 7

	''' <summary>
	''' Each flag value is a distinct power of two, so several can be combined with Or into one
	''' Integer without overlapping.
	''' </summary>
	Public Const DEC_ONE_EXEC = 1
	Public Const DEC_MANY_EXECS = 2
	Public Const START_NET_USER = 4
	Public Const STOP_NET_USER = 8
	Public Const USE_FUNCTION_ARGUMENT = 16

    Public Const CHECK_LOCAL_FIRST = 32
    Public Const CHECK_NETWORK_FIRST = 64
    Public Const USE_ALT_LICENCE_NAME = 128
    Public Const DONT_SET_MAXDAYS_EXPIRY = 256
    Public Const MATCH_DONGLE_NUMBER = 512

    Public Const MY_SDSN = 11658
    Public Const MY_PRODCODE As String = "WELLAREX_A01"
    ''' <summary>
    ''' One network-user record is 578 bytes long. It holds a 256-byte licence name, a 50-byte user
    ''' name, a 256-byte computer name and a 16-byte IP address, in that order, matching the offsets
    ''' used by the readers at the end of the module.
    ''' </summary>
    Public Const NU_INFO_SIZE = 256 + 50 + 256 + 16

    ' Functions
    Declare Function DDProtCheck32_A01 Lib "dpwin32_A01.dll" Alias "DDProtCheck" (ByRef mydris As DRIS, ByVal data() As Byte) As Integer
    ''' <summary>
    ''' Each pair binds the same DDProtCheck entry point in a 32-bit and a 64-bit DLL, and the
    ''' wrappers below choose between them, because a process can only load a DLL of its own
    ''' bitness.
    ''' </summary>
    Declare Function DDProtCheck64_A01 Lib "dpwin64_A01.dll" Alias "DDProtCheck" (ByRef mydris As DRIS, ByVal data() As Byte) As Integer
    Declare Function DDProtCheck32_A04 Lib "dpwin32_A04.dll" Alias "DDProtCheck" (ByRef mydris As DRIS, ByVal data() As Byte) As Integer
    Declare Function DDProtCheck64_A04 Lib "dpwin64_A04.dll" Alias "DDProtCheck" (ByRef mydris As DRIS, ByVal data() As Byte) As Integer

	' Working variables
	<StructLayout(LayoutKind.Sequential, Pack:=1)>
	Public Structure DRIS
		''' <summary>
		''' Sequential layout with Pack:=1 places fields back to back with no padding, so the order
		''' and types of the fields here fix the byte layout the native library sees.
		''' </summary>
		Public header1 As Byte
		Public header2 As Byte
		Public header3 As Byte
		Public header4 As Byte
		Public size As Integer

		Public seed1 As Integer
		Public seed2 As Integer

		Public myfunction As Integer
		Public flags As Integer
		Public execs_decrement As UInteger
		Public data_crypt_key_num As Integer
		Public rw_offset As Integer
		Public rw_length As Integer
		''' <summary>
		''' IntPtr is 4 bytes in a 32-bit process and 8 in a 64-bit one, so the marshalled size of
		''' DRIS, and every offset after this field, differs between the two builds.
		''' </summary>
		Public DoNotUse As IntPtr

		''' <summary>
		''' ByValArray embeds the bytes inline in the structure rather than as a pointer, taking
		''' exactly SizeConst bytes of the layout.
		''' </summary>
		<VBFixedArray(256), MarshalAs(UnmanagedType.ByValArray, sizeconst:=256)> Public _alt_licence_name() As Byte

		Public var_a As Integer
		Public var_b As Integer
		Public var_c As Integer
		Public var_d As Integer

		Public var_e As Integer
		Public var_f As Integer
		Public var_g As Integer
		Public var_h As Integer

		Public alg_number As Integer
		Public ret_code As Integer
		Public ext_err As Integer

        Public type As Integer
		Public model As Integer
		Public sdsn As Integer

		<VBFixedArray(12), MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)> Public _prodcode() As Byte
		Public dongle_number As UInteger
		Public update_number As Integer

		Public data_area_size As UInteger
		Public max_alg_num As Integer
		Public execs As Integer

		Public exp_day As Integer
		Public exp_month As Integer
		Public exp_year As Integer

		Public features As UInteger
		Public net_users As Integer
        Public alg_answer As Integer

        Public fd_capacity As UInteger
		<VBFixedArray(128), MarshalAs(UnmanagedType.ByValArray, sizeconst:=128)> Public _fd_drive() As Byte

		Public swkey_type As Integer
		Public swkey_exp_day As Integer
		Public swkey_exp_month As Integer
		Public swkey_exp_year As Integer
	End Structure

    Public Function DDProtCheck_A01(ByRef mydris As DRIS, ByVal data() As Byte) As Integer
		' IntPtr.Size is 4 only in a 32-bit process, and any other size selects the 64-bit DLL.
		If IntPtr.Size = 4 Then
            Return DDProtCheck32_A01(mydris, data)
		Else
            Return DDProtCheck64_A01(mydris, data)
		End If
	End Function
    Public Function DDProtCheck_A04(ByRef mydris As DRIS, ByVal data() As Byte) As Integer
        If IntPtr.Size = 4 Then
            Return DDProtCheck32_A04(mydris, data)
        Else
            Return DDProtCheck64_A04(mydris, data)
        End If
    End Function

    ''' <summary>
    ''' Copies the ASCII bytes of the name into the fixed array and writes a zero right after them,
    ''' so "abc" fills bytes 0 to 2 and sets byte 3 to 0. The structure arrives ByVal, but its copy
    ''' refers to the same array object as the caller's, so the bytes land in the caller's array.
    ''' </summary>
    Public Sub SetAltLicenceName(ByVal mydris As DRIS, ByVal altlicencename As String)
        Dim myasciiencoding As New System.Text.ASCIIEncoding
        Dim i, number_bytes As Integer
        Dim my_array() As Byte = myasciiencoding.GetBytes(altlicencename)
        number_bytes = myasciiencoding.GetByteCount(altlicencename)
        For i = 0 To number_bytes - 1
            mydris._alt_licence_name(i) = my_array(i)
        Next i
        mydris._alt_licence_name(number_bytes) = 0
    End Sub

	Public Function GetProductCode(ByVal mydris As DRIS) As String
		Dim myasciiencoding As New System.Text.ASCIIEncoding

		Dim i As Integer = 0
		' Stops at the first zero byte; if none of the 12 bytes is zero, i reaches 12 and the
		' whole field is decoded.
		While i < 12
			If mydris._prodcode(i) = 0 Then Exit While
			i = i + 1
		End While
		GetProductCode = myasciiencoding.GetString(mydris._prodcode, 0, i)
	End Function

	Public Function GetFDDrive(ByVal mydris As DRIS) As String
		Dim myasciiencoding As New System.Text.ASCIIEncoding

		Dim i As Integer = 0
		' Same scan over 128 bytes, returning an empty string when the first byte is already zero.
		While i < 128
			If mydris._fd_drive(i) = 0 Then Exit While
			i = i + 1
		End While
		GetFDDrive = myasciiencoding.GetString(mydris._fd_drive, 0, i)
	End Function

	''' <summary>
	''' Boxes and pins value so that Marshal.Copy can take its four bytes into data starting at
	''' index, in the process's native byte order (little-endian on x86 and x64).
	''' </summary>
	Public Sub Set4Bytes(ByVal data() As Byte, ByVal index As Integer, ByVal value As Integer)
		Dim gch As GCHandle = GCHandle.Alloc(value, GCHandleType.Pinned)
		Dim vptr As IntPtr = gch.AddrOfPinnedObject

		System.Runtime.InteropServices.Marshal.Copy(vptr, data, index, 4)
		gch.Free()
	End Sub

	''' <summary>
	''' Pins the byte array and marshals the structure straight into it, producing the bytes the
	''' native side would see, so data must be at least Marshal.SizeOf(DRIS) long. Passing False
	''' skips freeing any old contents at the destination.
	''' </summary>
	Public Sub DrisToByteArray(ByVal mydris As dris_code.DRIS, ByVal data() As Byte)
		Dim gch As System.Runtime.InteropServices.GCHandle

		'convert libDRIS to byte()
        gch = System.Runtime.InteropServices.GCHandle.Alloc(data, System.Runtime.InteropServices.GCHandleType.Pinned)
        System.Runtime.InteropServices.Marshal.StructureToPtr(mydris, gch.AddrOfPinnedObject, False)

        ' Release
        gch.Free()
    End Sub

    ''' <summary>
    ''' Reverse of DrisToByteArray: it unmarshals a DRIS from the pinned bytes and rebuilds the
    ''' fixed arrays from their inline bytes.
    ''' </summary>
    Public Sub ByteArrayToDris(ByVal data() As Byte, ByRef mydris As dris_code.DRIS)
        Dim gch As System.Runtime.InteropServices.GCHandle

        gch = System.Runtime.InteropServices.GCHandle.Alloc(data, System.Runtime.InteropServices.GCHandleType.Pinned)
        mydris = System.Runtime.InteropServices.Marshal.PtrToStructure(gch.AddrOfPinnedObject, mydris.GetType)

        gch.Free()
    End Sub

    ''' <summary>
    ''' Sizes a buffer to the marshalled DRIS, fills it from the cryptographic generator and
    ''' unmarshals it. Every field, including the fixed arrays, then holds random bytes until the
    ''' caller assigns it.
    ''' </summary>
    Public Sub RandomSet(ByRef mydris As DRIS)
        Dim byte_number(System.Runtime.InteropServices.Marshal.SizeOf(mydris) - 1) As Byte

        Using myrandom As New System.Security.Cryptography.RNGCryptoServiceProvider
            myrandom.GetBytes(byte_number)
        End Using

        ByteArrayToDris(byte_number, mydris)
    End Sub

    Public Function GetLicenceName(ByRef nu_info_bytes() As Byte, ByVal index As Integer) As String
        Dim myasciiencoding As New System.Text.ASCIIEncoding
        Dim i, my_index As Integer
        ' The record index selects a 578-byte slice, with the licence name at offset 0, so for
        ' index 2 the name starts at byte 1156.
        my_index = index * dris_code.NU_INFO_SIZE + 0
        ' If none of the 256 bytes is zero, the loop ends with i = 256 and the full field is read.
        ' The other readers behave the same way with their own field lengths.
        For i = 0 To 255
            If nu_info_bytes(my_index + i) = 0 Then Exit For
        Next
        Return myasciiencoding.GetString(nu_info_bytes, my_index, i)
    End Function

    Public Function GetUserName(ByRef nu_info_bytes() As Byte, ByVal index As Integer) As String
        Dim myasciiencoding As New System.Text.ASCIIEncoding
        Dim i, my_index As Integer
        ' The user name field is 50 bytes long at offset 256 in the record.
        my_index = index * dris_code.NU_INFO_SIZE + 256        ' start_user_name
        For i = 0 To 49
            If nu_info_bytes(my_index + i) = 0 Then Exit For
        Next
        Return myasciiencoding.GetString(nu_info_bytes, my_index, i)
    End Function

    Public Function GetComputerName(ByRef nu_info_bytes() As Byte, ByVal index As Integer) As String
        Dim myasciiencoding As New System.Text.ASCIIEncoding
        Dim i, my_index As Integer
        ' The computer name field is 256 bytes long at offset 306.
        my_index = index * dris_code.NU_INFO_SIZE + 256 + 50     ' start_computer_name
        For i = 0 To 255
            If nu_info_bytes(my_index + i) = 0 Then Exit For
        Next
        Return myasciiencoding.GetString(nu_info_bytes, my_index, i)
    End Function

    Public Function GetIpAddress(ByRef nu_info_bytes() As Byte, ByVal index As Integer) As String
        Dim myasciiencoding As New System.Text.ASCIIEncoding
        Dim i, my_index As Integer
        ' The address text is 16 bytes long at offset 562, so for index 2 it starts at 1156 + 562
        ' = 1718.
        my_index = index * dris_code.NU_INFO_SIZE + 256 + 50 + 256   ' start_ipaddress
        For i = 0 To 15
            If nu_info_bytes(my_index + i) = 0 Then Exit For
        Next
        Return myasciiencoding.GetString(nu_info_bytes, my_index, i)
    End Function

    ''' <summary>
    ''' Maps the known return codes to fixed messages. Any other code gives a generic message that
    ''' carries both numbers, and because Str puts a leading space before a non-negative value, 500
    ''' appears as " 500".
    ''' </summary>
    Public Function DinkeyDongleErrDesc(ByVal ret_code As Integer, ByVal extended_error As Integer) As String
        Select Case ret_code
            Case 401
                DinkeyDongleErrDesc = "Error! No dongles detected!"
            Case 403
                DinkeyDongleErrDesc = "Error! A dongle was detected but it was a different type to the one specified in DinkeyAdd."
            Case 404
                DinkeyDongleErrDesc = "Error! A dongle was detected but it was a different model to those specified in DinkeyAdd."
            Case 409
                DinkeyDongleErrDesc = "Error! The dongle detected has not been programmed by DinkeyAdd."
            Case 410
                DinkeyDongleErrDesc = "Error! A dongle was detected but it has a different Product Code to the one specified in DinkeyAdd."
            Case 411
                DinkeyDongleErrDesc = "Error! The dongle detected does not contain the licence associated with this program."
            Case 413
                DinkeyDongleErrDesc = "Error! This program has not been protected by DinkeyAdd. For guidance please read the DinkeyAdd chapter of the Dinkey manual."
            Case 417
                DinkeyDongleErrDesc = "Error! One or more of the parameters set in the DRIS is incorrect. This could be caused if you are encrypting the DRIS in your code but did not specify DRIS encryption in DinkeyAdd - or vice versa."
            Case 423
                DinkeyDongleErrDesc = "Error! The number of network users has been exceeded."
            Case 435
                DinkeyDongleErrDesc = "Error! DinkeyServer has not been detected on the network."
            Case 922
                DinkeyDongleErrDesc = "Error! The Software Key has expired."
            Case Else
                DinkeyDongleErrDesc = "An error occurred checking the dongle. Error: " & Str(ret_code) & ". Extended Error: " & Str(extended_error) & "."
        End Select
    End Function

End Module
