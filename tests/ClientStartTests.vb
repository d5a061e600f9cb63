Imports System.IO
Imports Xunit

''' <summary>
''' The Client's start as My.Application runs it: frmMain opened on a database of the test's own,
''' with no Server listening.
''' </summary>
Public Class ClientStartTests

    <Fact>
    Public Sub Start_ShowsPanels_OpensDatabase_RoasterOfflineWithoutServer()
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "ClientStart" & Guid.NewGuid.ToString("N")) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(Folder)
        LogServices.DatabaseDefs.DbDstFolder = Folder
        ' The tables and columns that the Client's start reads.
        Using Con As New System.Data.SQLite.SQLiteConnection("Data Source=" & Folder & LogServices.DatabaseDefs.DbFile)
            Con.Open()
            Using Cmd As System.Data.SQLite.SQLiteCommand = Con.CreateCommand
                Cmd.CommandText = "CREATE TABLE devices(device_id INTEGER, resource TEXT, description TEXT, roaster_model_id INTEGER);" &
                    "CREATE TABLE trenddef(id INTEGER, trend_desc TEXT, trend_type INTEGER, eng_ratio REAL, eng_units TEXT, y_gain REAL);" &
                    "CREATE TABLE eventdef(event_id INTEGER, mpt_tag_id INTEGER, event_desc TEXT, event_type INTEGER, icon_image TEXT);" &
                    "CREATE TABLE eventlog(event_seq INTEGER PRIMARY KEY, event_id INTEGER, device_id INTEGER, event_timestamp INTEGER, event_param TEXT, signal_level INTEGER);" &
                    "INSERT INTO devices VALUES(1, 'Coffee1.simatic', 'Roaster 1', 1);" &
                    "INSERT INTO trenddef VALUES(1, 'Air', 4, 1, '°C', 1), (2, 'Bean', 4, 1, '°C', 1), (3, 'Power', 4, 1, '%', 1);" &
                    "INSERT INTO eventdef VALUES(1, 50, 'Burner failure', 4, '');"
                Cmd.ExecuteNonQuery()
            End Using
        End Using
        ' A port that nobody listens on.
        Dim Port As Integer = FreeLoopbackPort()
        SaveSetting("MeltavikLogClientV5", "Settings", "RealtimeServerPort", CStr(Port))

        Dim Main As New Client.frmMain
        Dim Dialogs As New List(Of String)
        ' Any message box is answered, and noted, so that the test fails instead of hanging.
        Dim Answer As New Windows.Forms.Timer With {.Interval = 200, .Enabled = True}
        AddHandler Answer.Tick, Sub()
                                    For Each Frm As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).ToList
                                        If Frm IsNot Main And (Frm.GetType.Assembly Is Main.GetType.Assembly Or Frm.GetType.Name.Contains("MessageBox")) Then Dialogs.Add(Frm.GetType.Name) : Frm.Close()
                                    Next
                                End Sub
        Try
            Main.Show()
            Dim Until As Date = Now.AddSeconds(3)
            Do While Now < Until
                Windows.Forms.Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop

            Assert.Empty(Dialogs)
            Dim Screen As Client.usrProcTrendRecipe = Main.Controls.OfType(Of Client.usrProcTrendRecipe).Single
            Assert.True(Screen.Visible)
            Assert.True(Screen.Controls.Find("TrendMod", True).Single.Visible)
            Assert.True(Screen.Controls.Find("ProcessLayout", True).Single.Visible)
            Dim Roaster As Windows.Forms.Control = Screen.Controls.Find("RoasterSettings", True).Single
            Assert.True(Roaster.Visible)
            ' usrRoasterSettings finds this screen seven containers up.
            Assert.Same(Screen, Roaster.Parent.Parent.Parent.Parent.Parent.Parent.Parent)
            Assert.Equal(1, Screen.Device_ID)
            Assert.Equal("Coffee1.simatic", Screen.OpcResource)

            Assert.True(Client.GlobalsCommon.DbConnectionOpen)
            Assert.Equal(Data.ConnectionState.Open, Client.GlobalsCommon.DbConnect1.State)
            Assert.False(Client.GlobalsCommon.RealtimeClient.IsConnected)
            Assert.False(Screen.Device_is_Online)
            Assert.Equal("Alarm: Roaster offline", Roaster.Controls.Find("TB_Status", True).Single.Text)
        Finally
            Answer.Enabled = False
            Main.Close()
            DeleteSetting("MeltavikLogClientV5", "Settings", "RealtimeServerPort")
            Directory.Delete(Folder, True)
        End Try
    End Sub

End Class
