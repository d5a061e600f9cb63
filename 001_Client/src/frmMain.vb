Imports LogServices.RealtimeData

''' <summary>
''' The Client's start: reads the settings, opens the database that the Server installed, connects
''' to the Server and shows the foreground roaster's screen. A timer asks the Server whether that
''' roaster is online, for the dongle and for the PLC version.
''' </summary>
Public Class frmMain
    Private Const APPNAME As String = "MeltavikLogClientV5"
    Private Const SETTING As String = "Settings"

    Private ProcTrendRecipe As usrProcTrendRecipe
    Private OpcResource As String = ""
    Private RJ_Online, RJ_Dongle, RJ_PlcVersion As RemoteJob

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Read settings from registry
        RealtimeServer = GetSetting(APPNAME, SETTING, "RealtimeServer", "localhost")
        RealtimeServerPort = CInt(GetSetting(APPNAME, SETTING, "RealtimeServerPort", CStr(TRENDSERVER_PORT)))
        T_Max_Setp = CInt(GetSetting(APPNAME, SETTING, "T_Max_Setp", "250"))
        ' The temperature axis of the trend and the recipe curves reaches the highest setpoint.
        Axis_Y_Max_a = T_Max_Setp
        ModeFahrenheit = CBool(GetSetting(APPNAME, SETTING, "ModeFahrenheit", "False"))
        ServerApp = GetSetting(APPNAME, SETTING, "ServerApp", "")
        KeyboardApp = GetSetting(APPNAME, SETTING, "KeyboardApp", "")
        ShowIntakeControls = CBool(GetSetting(APPNAME, SETTING, "ShowIntakeControls", "False"))
        ShowDischargeControls = CBool(GetSetting(APPNAME, SETTING, "ShowDischargeControls", "False"))
        Device_ID_Foreground = CInt(GetSetting(APPNAME, SETTING, "Device_ID_Foreground", "1"))
        NrOfHours_Default = CDbl(GetSetting(APPNAME, SETTING, "NrOfHours_Default", "1"))
        MainForm = Me

        DbConnect1 = New SQLite.SQLiteConnection
        DbCommand1 = New SQLite.SQLiteCommand
        OpenDbConnection()
        My.Computer.FileSystem.CreateDirectory(RecipePath)

        If DbConnectionOpen Then
            DbCommand1.CommandText = "SELECT resource,roaster_model_id FROM devices WHERE device_id=@device_id"
            DbCommand1.Parameters.AddWithValue("@device_id", Device_ID_Foreground)
            DbReader1 = DbCommand1.ExecuteReader
            If DbReader1.Read Then
                OpcResource = DbReader1.GetString(0)
                RoasterModel_ID = DbReader1.GetInt32(1)
            End If
            DbReader1.Close()
            DbCommand1.Parameters.Clear()
        End If

        ' Every job joins the list before the client's thread starts to walk it.
        RJ_Online = New RemoteJob
        RJ_Dongle = New RemoteJob
        RJ_PlcVersion = New RemoteJob
        RealtimeClient.JobList.Add(RJ_Online)
        RealtimeClient.JobList.Add(RJ_Dongle)
        RealtimeClient.JobList.Add(RJ_PlcVersion)
        ProcTrendRecipe = New usrProcTrendRecipe
        ProcTrendRecipe.Dock = DockStyle.Fill
        ProcTrendRecipe.OpcResource = OpcResource
        ProcTrendRecipe.Device_ID = Device_ID_Foreground
        Me.Controls.Add(ProcTrendRecipe)
        ProcTrendRecipe.BringToFront()

        If RealtimeClient.Connect(RealtimeServer, 50, 1000, 1, RealtimeServerPort, LastExceptionDetails) = clsRealtimeClient.TransactionResult.Success Then
            ToolStripStatusLabel1.Text = "Server " & RealtimeServer & ":" & RealtimeServerPort
        Else
            ToolStripStatusLabel1.Text = "No Server at " & RealtimeServer & ":" & RealtimeServerPort & " " & LastExceptionDetails
        End If
        Tmr_ServerInfo.Enabled = True
    End Sub

    Private Sub Tmr_ServerInfo_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tmr_ServerInfo.Tick
        ' A lost connection, or no answer within 5 s, counts as offline.
        If RJ_Online.IsDone Then
            ProcTrendRecipe.Device_is_Online = (RJ_Online.JobResults(0) = "1")
        ElseIf Not RealtimeClient.IsConnected Or Now.Subtract(RJ_Online.PostedOn).TotalSeconds > 5 Then
            ProcTrendRecipe.Device_is_Online = False
        End If
        If RJ_Dongle.IsDone Then Dongle_Name = RJ_Dongle.JobResults(0)
        If RJ_PlcVersion.IsDone Then PlcVersionNr = CInt(Val(RJ_PlcVersion.JobResults(0)))
        RJ_Online.StartJob(JobTypeNr.Source7_DeviceOnlineCheck, OpcResource)
        RJ_Dongle.StartJob(JobTypeNr.Source4_ReadDongleInfo, OpcResource)
        RJ_PlcVersion.StartJob(JobTypeNr.Source8_ReadPlcVersionNr, OpcResource)
    End Sub

    Private Sub MenuItem_About_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_About.Click
        Using AboutForm As New frmAbout
            AboutForm.PlcVersionNr = PlcVersionNr.ToString
            AboutForm.ShowDialog()
        End Using
    End Sub

    Private Sub MenuItem_Diagnostics_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Diagnostics.Click
        frmTEST.Show()
    End Sub

    ' The trend's export and print jobs, on the trend of the foreground roaster.
    Private Sub MenuItem_Export_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Export.Click
        ProcTrendRecipe.TrendMod.CSV_Export()
    End Sub

    Private Sub MenuItem_PageSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_PageSetup.Click
        ProcTrendRecipe.TrendMod.PrintPageSetup()
    End Sub

    Private Sub MenuItem_PrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_PrintPreview.Click
        ProcTrendRecipe.TrendMod.PrintPreview()
    End Sub

    Private Sub MenuItem_Print_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Print.Click
        ProcTrendRecipe.TrendMod.PrintTrend()
    End Sub

    Private Sub MenuItem_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Exit.Click
        Me.Close()
    End Sub

    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Tmr_ServerInfo.Enabled = False
        RealtimeClient.LogOff()
        CloseDbConnection()
    End Sub

End Class
