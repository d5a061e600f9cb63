Imports System.Data.SQLite
Imports System.IO
Imports System.Net.Sockets
Imports LogServices
Imports LogServices.RealtimeData
Imports Microsoft.Win32
Imports Xunit

Public Class RealtimeTests
    Private Shared NextPort As Integer

    Private Shared Sub TakeFreePort()
        NextPort = FreeLoopbackPort()
    End Sub

    Friend Shared Function RunJob(ByVal Client As clsRealtimeClient, ByVal Type As JobTypeNr, ByVal Resource As String, Optional ByVal Items() As String = Nothing, Optional ByVal Values() As String = Nothing) As String()
        Dim Job As New RemoteJob
        Client.JobList.Add(Job)
        Job.StartJob(Type, Resource, Items, Values)
        Dim Until As Date = Now.AddSeconds(5)
        Do While Not Job.IsDone And Now < Until
            Threading.Thread.Sleep(20)
        Loop
        Assert.True(Job.IsDone, "no answer to job " & Type.ToString)
        Job.DisposeRequest = True
        Return Job.JobResults
    End Function

    <Fact>
    Public Sub ClientAndServerExchangeTagValuesTrendsAndPings()
        TakeFreePort()
        Dim Server As New clsRealtimeServer(2, NextPort)
        Dim Tags(0, 5) As Common.MPT
        Tags(0, 2).CurrentValue = "181.5"
        Tags(0, 3).LastUpdate = Now
        Server.Register_DLL_TAGS_Source(Tags)
        Dim Db As String = Path.GetTempFileName
        Using Conn As New SQLiteConnection("Data Source=" & Db)
            Conn.Open()
            Dim Cmd As SQLiteCommand = Conn.CreateCommand
            Cmd.CommandText = "CREATE TABLE trenddef (id INTEGER, trend_desc TEXT, mpt_tag_id INTEGER, max_dev REAL, trend_type INTEGER, mpt_tag_id_setp INTEGER, eng_ratio REAL, eng_units TEXT);" & _
                              "INSERT INTO trenddef VALUES (7, 'Bean', 2, 5, 2, 4, 0.1, '°C')"
            Cmd.ExecuteNonQuery()
            Dim Pen As New Trender(Cmd, 7)
            Trender.colTrenders.Clear()
            Pen.Actual = 181.5
            Trender.colTrenders.Add(Pen)
        End Using
        Dim Client As New clsRealtimeClient
        Dim Details As String = ""
        Try
            Assert.Equal(clsRealtimeClient.TransactionResult.Success, Client.Connect("127.0.0.1", 20, 2000, 1, NextPort, Details))
            Assert.Equal("181.5", RunJob(Client, JobTypeNr.Source2_ReadPlcValues, "Coffee1.simatic", {"2"})(0))
            Assert.Equal({"-1", "181.5"}, RunJob(Client, JobTypeNr.Source2_ReadPlcValues, "Coffee1.simatic", {"9", "2"}))
            Assert.Equal("dll_not_registered", RunJob(Client, JobTypeNr.Source3_WritePlcValues, "Coffee2.simatic", {"4"}, {"200"})(0))
            RunJob(Client, JobTypeNr.Source3_WritePlcValues, "Coffee1.simatic", {"4"}, {"200"})
            Assert.Equal("200", Tags(0, 4).NewValue)
            Assert.Equal("181.50|5.00|0.00|0.100000|°C|", RunJob(Client, JobTypeNr.Source1_LiveTrendValues, "Coffee1.simatic", {"7", "8"})(0))
            Assert.Equal("-1", RunJob(Client, JobTypeNr.Source1_LiveTrendValues, "Coffee1.simatic", {"8"})(0))
            Assert.Equal("1", RunJob(Client, JobTypeNr.Source7_DeviceOnlineCheck, "Coffee1.simatic")(0))
            Assert.Equal("??", RunJob(Client, JobTypeNr.Source4_ReadDongleInfo, "Coffee1.simatic")(0))
            Client.LogOff()
            Assert.False(Client.IsConnected)
        Finally
            Trender.colTrenders.Clear()
            Server.Terminate()
        End Try
    End Sub

    <Fact>
    Public Sub ClientPastMaxNrOfClientsIsRefused_ARequestWithAFieldMissingIsNotRecognized()
        TakeFreePort()
        Dim Server As New clsRealtimeServer(1, NextPort)
        Try
            Dim First As New TcpClient("127.0.0.1", NextPort)
            First.GetStream.Write(Text.Encoding.ASCII.GetBytes("000000016#1#7#5#"), 0, 16)
            Dim Reply(29) As Byte
            First.GetStream.Read(Reply, 0, 30)
            Assert.Equal("000000030#error not recognized", Text.Encoding.ASCII.GetString(Reply))
            Dim Second As New TcpClient("127.0.0.1", NextPort)
            Second.ReceiveTimeout = 3000
            Dim Buffer(10) As Byte
            Assert.Equal(0, Second.GetStream.Read(Buffer, 0, 10))
            Assert.Equal(1, Server.ClientCount)
            First.Close()
        Finally
            Server.Terminate()
        End Try
    End Sub

    ''' <summary>A Server's reply may come in several parts, and be longer than the buffer.</summary>
    <Fact>
    Public Sub ClientReadsAReplyThatComesInParts()
        TakeFreePort()
        Dim Listener As New TcpListener(Net.IPAddress.Loopback, NextPort)
        Listener.Start()
        Dim Fake As New Threading.Thread(
            Sub()
                Dim Socket As Socket = Listener.AcceptSocket
                Dim Buffer(4096) As Byte
                Do
                    ' header#1#id#type#resource#items#: the resource gives the length of the answer
                    Dim Request() As String = Text.Encoding.ASCII.GetString(Buffer, 0, Socket.Receive(Buffer)).Split("#"c)
                    Dim Body As String = "1#" & Request(2) & "#" & Request(3) & "#1;" & New String("x"c, Val(Request(4))) & ";#"
                    Dim Reply() As Byte = Text.Encoding.ASCII.GetBytes((Body.Length + 10).ToString("D09") & "#" & Body)
                    If Request(4) = "" Then Socket.Send(Reply) : Continue Do
                    Socket.Send(Reply, 20, SocketFlags.None)
                    Threading.Thread.Sleep(200)
                    Socket.Send(Reply, 20, Reply.Length - 20, SocketFlags.None)
                Loop
            End Sub) With {.IsBackground = True}
        Fake.Start()
        Dim Client As New clsRealtimeClient
        Try
            Assert.Equal(clsRealtimeClient.TransactionResult.Success, Client.Connect("127.0.0.1", 20, 2000, 1, NextPort, ""))
            Assert.Equal(3, RunJob(Client, JobTypeNr.Source4_ReadDongleInfo, "3")(0).Length)
            Assert.Equal(5000, RunJob(Client, JobTypeNr.Source4_ReadDongleInfo, "5000")(0).Length)
        Finally
            Client.ClientStopRequest = True
            Listener.Stop()
        End Try
    End Sub
End Class

Public Class LibraryRuleTests
    <Fact>
    Public Sub DeviceTableQueryReadsRoastersAndWritesDefaults()
        ' Roaster7's key is made new (a ten-roaster test writes one), so it gets the defaults.
        Registry.CurrentUser.DeleteSubKeyTree(RegistryAccess.REGKEY_OPC_SETTINGS & "\\Roaster7", False)
        RegistryAccess.NrOfRoasters = 7
        Dim RK As RegistryKey = Nothing
        RegistryAccess.OpenAndCreateIfNotExist(RK, RegistryAccess.REGKEY_OPC_SETTINGS & "\\Roaster2")
        RK.SetValue("CPU type", Common.tCpuType.Moeller_NT, RegistryValueKind.DWord)
        RK.SetValue("Description", "Joe's", RegistryValueKind.String)
        RK.SetValue("Roaster model", 1, RegistryValueKind.DWord)
        RK.Close()
        RegistryAccess.OpenAndCreateIfNotExist(RK, RegistryAccess.REGKEY_OPC_SETTINGS & "\\Roaster3")
        RK.SetValue("CPU type", 99, RegistryValueKind.DWord)
        RK.Close()
        Dim Query As String = ""
        RegistryAccess.DeviceTableQuery(Query)
        Assert.StartsWith("DELETE FROM devices;", Query)
        Assert.Contains("VALUES(2,'Coffee2.net01','Joe''s',1);", Query)
        Assert.DoesNotContain("VALUES(3,", Query)
        Assert.Contains("VALUES(7,'Coffee7.simatic','[Roaster description]',0);", Query)
        RegistryAccess.OpenAndCreateIfNotExist(RK, RegistryAccess.REGKEY_OPC_SETTINGS & "\\Roaster7")
        Assert.Equal("192.168.2.180", RK.GetValue("IP address"))
        RK.Close()
    End Sub

    <Fact>
    Public Sub SortableTimeRoundTripsAndSortsInTimeOrder()
        Dim Early As New clsSortableTime(#3/9/2024 9:05:01 AM#, "")
        Dim Late As New clsSortableTime(#1/1/1980#, "20241103101500250")
        Assert.Equal(#3/9/2024 9:05:01 AM#, New clsSortableTime(Now, Early.ToString).DT)
        Assert.Equal(New Date(2024, 11, 3, 10, 15, 0, 250), Late.DT)
        Assert.True(CLng(Early.ToString) < CLng(Late.ToString))
    End Sub

    <Fact>
    Public Sub FileCrypterRoundTripsAndRefusesWrongKeyOrMissingFile()
        Dim Plain As String = Path.GetTempFileName, Crypt As String = Path.GetTempFileName
        File.WriteAllText(Plain, "line 1" & vbCrLf & "line 2")
        FileCrypter.EncryptFile(Plain, FileCrypter.DefaultCryptkey(), Crypt)
        Dim Text As String = ""
        Assert.NotEqual("line 1", File.ReadAllText(Crypt).Substring(0, 6))
        Assert.True(FileCrypter.ReadEncryptedFile(Crypt, FileCrypter.DefaultCryptkey(), Text))
        Assert.Equal("line 1" & vbCrLf & "line 2", Text)
        Assert.False(FileCrypter.ReadEncryptedFile(Crypt, "another key", Text))
        Assert.False(FileCrypter.ReadEncryptedFile(Crypt & ".missing", FileCrypter.DefaultCryptkey(), Text))
        Dim Hex As String = "", Mirrored As String = ""
        FileCrypter.StringToHex("AZ0", Hex)
        FileCrypter.MirrorString(Hex, Mirrored)
        Assert.Equal("03A514", Mirrored)
    End Sub

    <Fact>
    Public Sub LoginRaisesTheLevelOfThePasswordAndRefusesAWrongOne()
        Dim Login As New LoginForm(5)
        Dim Raised As New List(Of Integer)
        AddHandler Login.AccessLevelChanged, Sub(Level As Integer) Raised.Add(Level)
        Login.RequiredPassword(0) = "settings"
        Login.RequiredPassword(1) = "service"
        Login.Show()
        Login.TextBox_Password.Text = "service"
        Login.Button_OK.PerformClick()
        Assert.Equal(1, CInt(Login.CurrentAccessLevel))
        Login.CurrentAccessLevel = Common.tAccessLevel.none
        Assert.Equal({1, -1}, Raised.ToArray)
        Login.Dispose()
    End Sub
End Class
