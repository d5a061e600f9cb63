Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Encrypts and reads back the small text files that the programs keep (AES, with the IV in
''' front of the data), and the helpers that the hardware release code is built from.
''' </summary>
Public Module FileCrypter
    Public HwReleaseFolder As String = DatabaseDefs.DbDstFolder

    Public Function DefaultCryptkey() As String
        Return My.Application.Info.ProductName & "|" & REGKEY_OPC_SETTINGS
    End Function

    Private Function MakeAes(ByVal Key As String) As Aes
        Dim A As Aes = Aes.Create()
        Using Sha As SHA256 = SHA256.Create()
            A.Key = Sha.ComputeHash(Encoding.UTF8.GetBytes(Key))
        End Using
        Return A
    End Function

    Public Sub EncryptFile(ByVal SourceFile As String, ByVal Key As String, ByVal DestFile As String)
        Dim Plain As Byte() = File.ReadAllBytes(SourceFile)
        Using A As Aes = MakeAes(Key), Output As New FileStream(DestFile, FileMode.Create)
            Output.Write(A.IV, 0, A.IV.Length)
            Using Cs As New CryptoStream(Output, A.CreateEncryptor(), CryptoStreamMode.Write)
                Cs.Write(Plain, 0, Plain.Length)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' False when the file is missing or can't be decrypted with this key; Content is then left
    ''' as it was.
    ''' </summary>
    Public Function ReadEncryptedFile(ByVal FileName As String, ByVal Key As String, ByRef Content As String) As Boolean
        Try
            Dim Data As Byte() = File.ReadAllBytes(FileName)
            Using A As Aes = MakeAes(Key)
                Dim IV(A.BlockSize \ 8 - 1) As Byte
                Array.Copy(Data, IV, IV.Length)
                A.IV = IV
                Using Dec As ICryptoTransform = A.CreateDecryptor()
                    Content = Encoding.UTF8.GetString(Dec.TransformFinalBlock(Data, IV.Length, Data.Length - IV.Length))
                End Using
            End Using
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' An id of the disk this program is installed on: its size and format, with the machine name.
    ''' </summary>
    Public Function GetInstallation_ID_by_PhysDrive() As String
        Dim Drive As New DriveInfo(Path.GetPathRoot(AppDomain.CurrentDomain.BaseDirectory))
        Dim Id As String = Environment.MachineName & Drive.TotalSize.ToString & Drive.DriveFormat
        Using Sha As SHA256 = SHA256.Create()
            Return BitConverter.ToString(Sha.ComputeHash(Encoding.UTF8.GetBytes(Id)), 0, 4).Replace("-", "")
        End Using
    End Function

    Public Sub StringToHex(ByVal Input As String, ByRef Output As String)
        Dim Sb As New StringBuilder
        For Each C As Char In Input
            Sb.Append(AscW(C).ToString("X2"))
        Next
        Output = Sb.ToString
    End Sub

    Public Sub MirrorString(ByVal Input As String, ByRef Output As String)
        Dim Chars As Char() = Input.ToCharArray
        Array.Reverse(Chars)
        Output = New String(Chars)
    End Sub
End Module
