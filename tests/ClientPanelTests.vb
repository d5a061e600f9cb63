Imports System.IO
Imports LogServices
Imports LogServices.RealtimeData
Imports Xunit
Imports Client.GlobalsCommon
Imports Param = Client.usrRoasterSettings.tRoasterParameters

''' <summary>
''' C2, C3 and C10 to C13: the roaster panel and the forms around it, used as an operator uses them,
''' with the Server behind its licence check in Simulation; then the rules they rest on.
''' </summary>
Public Class ClientPanelTests
    Private Shared SavedPort As String

    ''' <summary>A timer that hands every form open (message boxes included) to Answer while modal dialogs run.</summary>
    Private Shared Function Answering(ByVal Answer As Action(Of Form)) As Timer
        Dim T As New Timer With {.Interval = 150, .Enabled = True}
        AddHandler T.Tick, Sub() Application.OpenForms.Cast(Of Form).ToList.ForEach(Answer)
        Return T
    End Function

    Private Shared Sub Press(ByVal Button As Button, ByVal Down As Boolean)
        Dim E As New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)
        ServerHarness.CallPrivate(Button, If(Down, "OnMouseDown", "OnMouseUp"), E)
    End Sub

    Private Shared Function Panel(ByVal Main As Client.frmMain) As Client.usrRoasterSettings
        Return Main.Controls.Find("RoasterSettings", True).Single
    End Function

    ''' <summary>
    ''' The Server in Simulation on a free port, its link to roaster 1's PLC dropped so that
    ''' SimulationCurve feeds the roaster; then the Client started on it (a realtime client logged
    ''' off by an earlier Client does not connect again), until the roaster shows online (the tests
    ''' check it in their Try, so that Stop runs).
    ''' </summary>
    Private Shared Function Start(ByRef Srv As Server.frmMain) As Client.frmMain
        ServerHarness.ConfigureRoasters({Common.tCpuType.S7_1200})
        Dim Port As String = CStr(FreeLoopbackPort())
        SavedPort = GetSetting("MeltavikLogServerV5", "Settings", "RealtimeServerPort", "9105")
        SaveSetting("MeltavikLogServerV5", "Settings", "RealtimeServerPort", Port)
        SaveSetting("MeltavikLogClientV5", "Settings", "RealtimeServerPort", Port)
        Srv = ServerHarness.StartBehindLicence()
        Srv.Mode_Simu.PerformClick()
        Server.frmConnect_Simatic1.Disconnect()
        RealtimeClient = New clsRealtimeClient
        Dim Main As New Client.frmMain
        Main.Show()
        PumpUntil(Function() Panel(Main).Device_is_Online)
        Return Main
    End Function

    Private Shared Sub [Stop](ByVal Main As Client.frmMain, ByVal Srv As Server.frmMain)
        Main.Close()
        If Srv IsNot Nothing Then ServerHarness.Stop_(Srv)
        SaveSetting("MeltavikLogServerV5", "Settings", "RealtimeServerPort", SavedPort)
        DeleteSetting("MeltavikLogClientV5", "Settings", "RealtimeServerPort")
    End Sub

    ''' <summary>A panel of its own, on a realtime client that is not connected.</summary>
    Private Shared Function NewPanel() As Client.usrRoasterSettings
        RealtimeClient = New clsRealtimeClient
        Return New Client.usrRoasterSettings
    End Function

    ''' <summary>
    ''' C2: actual values, setpoints and bars from the simulation; up once and held down write the
    ''' air setpoint, read back; the valve buttons write their command tags; the status line shows
    ''' Roasting, the scrolling alarms, and "Roaster offline" once the Server stops.
    ''' </summary>
    <Fact>
    Public Sub RoasterPanel_FollowsTheSimulation_WritesSetpointsAndValves_ShowsStatus()
        SaveSetting("MeltavikLogClientV5", "Settings", "ShowIntakeControls", "True")
        SaveSetting("MeltavikLogClientV5", "Settings", "ShowDischargeControls", "True")
        Dim Srv As Server.frmMain = Nothing
        Dim Main As Client.frmMain = Start(Srv)
        Dim P As Client.usrRoasterSettings = Panel(Main)
        Dim Tags As Common.MPT(,) = Server.frmMain.DLL_TAGS
        Try
            Assert.True(PumpUntil(Function() P.TB_Status.Text = "Roasting" And P.LB_Temp_Setp.Text = "180°C"))
            Assert.Equal({"Auto", "54 Hz", "105 Pa"}, {P.LB_Power_Setp.Text, P.LB_Drum_Setp.Text, P.LB_ExhaustFan_Setp.Text})
            Assert.InRange(CInt(Val(P.LB_BeanAct.Text)), 50, 90)
            Assert.InRange(CSng(P.LB_RoRAct.Text), 6.0F, 10.0F)
            Assert.True(P.BAR_DrumPressure.Visible And P.BAR_ActPower.Visible)
            Assert.InRange(P.BAR_DrumPressure.Value, 102, 108)
            Assert.InRange(P.BAR_ActPower.Value, 20, 40)
            Dim Air As String = P.LB_AirAct.Text
            Assert.InRange(CInt(Val(Air)), 100, 140)
            Assert.True(PumpUntil(Function() P.LB_AirAct.Text <> Air))

            Press(P.BT_ValueUp, True)
            Press(P.BT_ValueUp, False)
            Assert.Equal("181°C", P.LB_Temp_Setp.Text)
            Assert.True(PumpUntil(Function() CStr(Tags(0, 58).CurrentValue) = "181"))
            Press(P.BT_ValueDown, True)
            Assert.True(PumpUntil(Function() P.Online_Setp_AirTemp <= 170))
            Press(P.BT_ValueDown, False)
            Dim Held As Integer = P.Online_Setp_AirTemp
            Assert.Equal(0, (180 - Held) Mod 5)
            Assert.True(PumpUntil(Function() CStr(Tags(0, 58).CurrentValue) = CStr(Held)))
            Assert.True(PumpUntil(Function() P.BT_Temp_Setp.Enabled))
            Tags(0, 58).NewValue = "200"
            Assert.True(PumpUntil(Function() P.LB_Temp_Setp.Text = "200°C"))

            Assert.True(P.BT_DischargeValve.Visible And P.BT_IntakeValve.Visible)
            P.BT_DischargeValve.PerformClick()
            Press(P.BT_ValueUp, True)
            Press(P.BT_ValueUp, False)
            Assert.True(PumpUntil(Function() CStr(Tags(0, 20).CurrentValue) = "1"))
            Assert.True(PumpUntil(Function() P.BT_IntakeValve.Enabled))
            P.BT_IntakeValve.PerformClick()
            Press(P.BT_ValueDown, True)
            Press(P.BT_ValueDown, False)
            Assert.True(PumpUntil(Function() CStr(Tags(0, 21).CurrentValue) = "1"))

            Tags(0, 23).NewValue = "1"
            Tags(0, 25).NewValue = "1"
            Tags(0, 69).NewValue = "1"
            Assert.True(PumpUntil(Function() P.TB_Status.Text = "Alarm: Alarm 1"))
            Assert.True(PumpUntil(Function() P.TB_Status.Text = "Alarm: Alarm 3"))

            ServerHarness.Stop_(Srv)
            Srv = Nothing
            Assert.True(PumpUntil(Function() P.TB_Status.Text = "Alarm: Roaster offline"))
            Assert.Equal("?", P.LB_Temp_Setp.Text)
        Finally
            [Stop](Main, Srv)
            DeleteSetting("MeltavikLogClientV5", "Settings", "ShowIntakeControls")
            DeleteSetting("MeltavikLogClientV5", "Settings", "ShowDischargeControls")
        End Try
    End Sub

    ''' <summary>C3: the large temperature window and the stopwatch, opened from the panel.</summary>
    <Fact>
    Public Sub LargeTemperatureAndStopwatch_OpenFromThePanel_ShowLiveValuesAndElapsedTime()
        Dim Srv As Server.frmMain = Nothing
        Dim Main As Client.frmMain = Start(Srv)
        Dim P As Client.usrRoasterSettings = Panel(Main)
        Dim Large As Client.frmActualTemp_Large = ServerHarness.GetPrivate(P, "ActualTemp_Large")
        Dim Watch As Client.frmStopWatch = ServerHarness.GetPrivate(P, "StopWatch")
        Try
            ServerHarness.CallPrivate(P.PictureBox6, "OnClick", EventArgs.Empty)
            Assert.True(Large.Visible)
            Assert.True(PumpUntil(Function() Large.tSet = "180°C" And Large.tAirAct = P.LB_AirAct.Text And Large.tBeanRoR = P.LB_RoRAct.Text))
            Dim Air As String = Large.tAirAct
            Assert.True(PumpUntil(Function() Large.tAirAct <> Air))

            ServerHarness.CallPrivate(P.PictureBox5, "OnClick", EventArgs.Empty)
            Assert.True(Watch.Visible)
            Watch.BT_Start.PerformClick()
            Assert.True(PumpUntil(Function() TimeSpan.Parse(Watch.LB_Elapsed.Text).TotalSeconds >= 1))
            Watch.Close()
            Assert.False(Watch.Visible)
            ServerHarness.CallPrivate(P.PictureBox5, "OnClick", EventArgs.Empty)
            Watch.BT_Stop.PerformClick()
            Dim Stopped As String = Watch.LB_Elapsed.Text
            Assert.True(TimeSpan.Parse(Stopped).TotalSeconds >= 1)
            PumpUntil(Function() False, 0.5)
            Assert.Equal(Stopped, Watch.LB_Elapsed.Text)
        Finally
            ' Closing only hides them, and they stay open when their owner closes.
            Large.Dispose()
            Watch.Dispose()
            [Stop](Main, Srv)
        End Try
    End Sub

    ''' <summary>
    ''' C10: a tap on the action parameter of frmRecipeActionsEdit opens the keypad; the value typed
    ''' is set, brought back into the limits of the chosen action (drum speed 35 to 75 Hz).
    ''' </summary>
    <Fact>
    Public Sub NumericKeypad_FromTheActionEditor_SetsTheValueWithinTheLimits()
        Dim Edit As New Client.frmRecipeActionsEdit With {.EditObject = New Client.clsRecipe_by_RoR.clsRecipeAction With {.ActionDuration = -1}}
        Dim Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Dim Keys As String() = {}
        Dim Keypad As Timer = Answering(Sub(F)
                                            Dim K As Client.frmNumKey = TryCast(F, Client.frmNumKey)
                                            If K Is Nothing Then Return
                                            K.ButtonC.PerformClick()
                                            For Each Key As String In Keys
                                                CType(K.Controls.Find(Key, True).Single, Button).PerformClick()
                                            Next
                                            K.ButtonSave.PerformClick()
                                        End Sub)
        Try
            Edit.Show()
            ' An infinite action (-1) switched to timed starts at 0 s.
            Edit.RB_Infinite.Checked = True
            Edit.RB_Timed.Checked = True
            Assert.Equal(0.0F, Edit.UpDn_ActionDuration_b.Value)
            Edit.CB_Action.SelectedItem = tRoasterCommands.Override_Setpoint_Drumspeed
            Dim UpDn As Client.usrNumUpDn_Touch = Edit.UpDn_ActionParameter
            For Each Typed In {({"Button6", "Button2"}, 62.0F), ({"Button9", "Button9"}, 75.0F), ({"Button1"}, 35.0F)}
                Keys = Typed.Item1
                ServerHarness.CallPrivate(UpDn.PictureBox1, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
                Assert.Equal(Typed.Item2, UpDn.Value)
            Next
            ' With a decimal comma the fraction is kept.
            UpDn.DecimalPlaces = 1
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            Keys = {"Button6", "Button2", "ButtonDec", "Button5"}
            ServerHarness.CallPrivate(UpDn.PictureBox1, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
            Assert.Equal(62.5F, UpDn.Value)
            ' A power override stored as 1 shows 0, and OK stores 1 again.
            Edit.EditObject = New Client.clsRecipe_by_RoR.clsRecipeAction With {.ActionType = tRoasterCommands.Override_Setpoint_Power, .ActionParameter = 1}
            ServerHarness.CallPrivate(Edit, "frmRecipeActionsEdit_Shown", Nothing, EventArgs.Empty)
            Assert.Equal(0.0F, UpDn.Value)
            Edit.PB_Ok.PerformClick()
            Assert.Equal(1.0F, Edit.EditObject.ActionParameter)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Culture
            Keypad.Dispose()
            Edit.Close()
        End Try
    End Sub

    ''' <summary>
    ''' C11: Help > About shows the version, the dongle id from the Server ("??": no dongle), the
    ''' roasting hours and the PLC version; a wrong release code is refused and nothing is released.
    ''' </summary>
    <Fact>
    Public Sub About_ShowsVersionDongleHoursPlcVersion_RefusesAWrongReleaseCode()
        PlcVersionNr = 0
        Dongle_Name = ""
        Dim Srv As Server.frmMain = Nothing
        Dim Main As Client.frmMain = Start(Srv)
        Dim Shown, Refusal As String
        Dim GiveUp As Date = Now.AddSeconds(15)
        Dim Dialogs As Timer = Answering(Sub(F)
                                             Dim A As Client.frmAbout = TryCast(F, Client.frmAbout)
                                             If A IsNot Nothing AndAlso Shown Is Nothing AndAlso A.TextBox1.Text <> "" Then
                                                 Shown = A.TextBox1.Text & A.TextBox3.Text
                                                 A.TextBox4.Text = "0123456789"
                                                 A.BeginInvoke(New Action(AddressOf A.Btn_Release.PerformClick))
                                             ElseIf A IsNot Nothing And (Refusal IsNot Nothing Or Now > GiveUp) Then
                                                 A.Btn_Ok.PerformClick()
                                             ElseIf F.GetType.Name.Contains("MessageBox") Then
                                                 Refusal = ServerHarness.GetPrivate(F, "msgbox_text")
                                                 F.Close()
                                             End If
                                         End Sub)
        Try
            Assert.True(PumpUntil(Function() PlcVersionNr = 540 And Dongle_Name = "??"))
            Main.MenuItem_About.PerformClick()
            Assert.StartsWith("Trending (Client), version ", Shown)
            Assert.Contains("Dongle: ??", Shown)
            Assert.Contains("Roasting Hrs: ", Shown)
            Assert.Contains("PLC versionNr: 540", Shown)
            Assert.Equal("Releasecode is incorrect, please try again", Refusal)
            Assert.False(File.Exists(FileCrypter.HwReleaseFolder & "Release.cry"))
        Finally
            Dialogs.Dispose()
            [Stop](Main, Srv)
        End Try
    End Sub

    ''' <summary>C12: Help > Diagnostics counts the realtime client's jobs; no capture device is listed.</summary>
    <Fact>
    Public Sub Diagnostics_ShowsTheRealtimeClientCounters_WebcamListStaysEmpty()
        Dim Srv As Server.frmMain = Nothing
        Dim Main As Client.frmMain = Start(Srv)
        Dim Diag As Client.frmTEST = Client.My.MyProject.Forms.frmTEST
        Try
            Main.MenuItem_Diagnostics.PerformClick()
            Dim Jobs As Func(Of Long) = Function() Val(Text.RegularExpressions.Regex.Match(Diag.TextBox1.Text, "nfo_JobsProcessed :\s+(\d+)").Groups(1).Value)
            Assert.True(PumpUntil(Function() Diag.TextBox1.Text.StartsWith("err_Repeated")))
            Dim First As Long = Jobs()
            Assert.True(First > 0)
            Assert.True(PumpUntil(Function() Jobs() > First))
            Assert.Contains("err_ChecksumNoMatch :    0", Diag.TextBox1.Text)
            Diag.Button1.PerformClick()
            Assert.Empty(Diag.ListView1.Items)
        Finally
            Diag.Close()
            [Stop](Main, Srv)
        End Try
    End Sub

    ''' <summary>
    ''' C13: the keyboard button of the trend toolbar starts KeyboardApp (here a script that leaves
    ''' a mark); a KeyboardApp that cannot start is reported.
    ''' </summary>
    <Fact>
    Public Sub KeyboardButton_StartsKeyboardApp_ReportsOneThatCannotStart()
        Dim Script As String = Path.Combine(Path.GetTempPath, "keyboard-" & Guid.NewGuid.ToString("N"))
        File.WriteAllText(Script, "#!/bin/sh" & vbLf & "touch """ & Script & ".started""" & vbLf)
        Process.Start("chmod", "+x " & Script).WaitForExit()
        SaveSetting("MeltavikLogClientV5", "Settings", "KeyboardApp", Script)
        Dim Srv As Server.frmMain = Nothing
        Dim Main As Client.frmMain = Start(Srv)
        Dim Report As String = Nothing
        Dim Dialogs As Timer = Answering(Sub(F)
                                             If F.GetType.Name.Contains("MessageBox") Then Report = ServerHarness.GetPrivate(F, "msgbox_text") : F.Close()
                                         End Sub)
        Try
            Dim Trend As Client.usrTrendMod_Paneled = Main.Controls.Find("TrendMod", True).Single
            Trend.ToolStripButton11.PerformClick()
            Assert.True(PumpUntil(Function() File.Exists(Script & ".started")))
            Assert.Null(Report)
            KeyboardApp = Script & ".missing"
            Trend.ToolStripButton11.PerformClick()
            Assert.NotNull(Report)
        Finally
            Dialogs.Dispose()
            [Stop](Main, Srv)
            DeleteSetting("MeltavikLogClientV5", "Settings", "KeyboardApp")
            File.Delete(Script)
            File.Delete(Script & ".started")
        End Try
    End Sub

    ''' <summary>
    ''' Before a write every setpoint is brought into its limits: air 5 to T_Max_Setp, fan 0 to 100,
    ''' drum 35 to 75, power 0 to the PLC's maximum, drum pressure within the roaster's range
    ''' unless the roaster has none (-999).
    ''' </summary>
    <Fact>
    Public Sub Setpoints_AreClampedToTheirLimitsBeforeTheyAreWritten()
        Dim P As Client.usrRoasterSettings = NewPanel()
        Dim Written As RemoteJob = ServerHarness.GetPrivate(P, "RJ_Set_Temp")
        Dim Saved As Integer() = {T_Max_Setp, PlcVersionNr}
        T_Max_Setp = 250
        PlcVersionNr = 540
        P.Online_Setp_MinDrumPressure = 20
        P.Online_Setp_MaxDrumPressure = 200
        Try
            For Each Case_ In {({400, 120, 90, 150, 300}, "58;250;63;100;62;75;64;101;61;200;"),
                               ({1, -5, 10, -3, 5}, "58;5;63;0;62;35;64;0;61;20;"),
                               ({100, 50, 50, 50, -999}, "58;100;63;50;62;50;64;50;61;-999;")}
                P.Online_Setp_AirTemp = Case_.Item1(0)
                P.Online_Setp_FanSpeed = Case_.Item1(1)
                P.Online_Setp_DrumSpeed = Case_.Item1(2)
                P.Online_Setp_Power = Case_.Item1(3)
                P.Online_Setp_DrumPressure = Case_.Item1(4)
                Written.IsPosted = False
                ServerHarness.CallPrivate(P, "SendDelayTimer_Tick", Nothing, EventArgs.Empty)
                Assert.EndsWith("#5;" & Case_.Item2 & "#", Written.OutgoingMessage)
            Next
        Finally
            T_Max_Setp = Saved(0)
            PlcVersionNr = Saved(1)
            P.UnregisterFromRealtimeClient()
            P.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Power steps: 1 % from PLC version 540 on (held: steps of 5), 10 % before it (always one),
    ''' and the 0-1-4-7-11 ladder with a three-stage burner; labels from TranslatePower.
    ''' </summary>
    <Fact>
    Public Sub PowerSteps_FollowThePowerResolution()
        Dim P As Client.usrRoasterSettings = NewPanel()
        Dim SavedVersion As Integer = PlcVersionNr
        P.Device_is_Online = True
        ServerHarness.CallPrivate(P, "SelectParameter", Param.Power)
        Dim Steps = Function(Start As Integer, Up As Boolean, StepSize As Integer, Count As Integer) As String
                        P.Online_Setp_Power = Start
                        Dim Seen As New List(Of String)
                        For N As Integer = 1 To Count
                            ServerHarness.CallPrivate(P, If(Up, "IncrementValue", "DecrementValue"), StepSize)
                            Seen.Add(P.LB_Power_Setp.Text)
                        Next
                        Return String.Join(" ", Seen)
                    End Function
        Try
            ThreeStageBurner = False
            PlcVersionNr = 540
            Assert.Equal("Off 1% 6% 11%", Steps(0, True, 1, 2) & " " & Steps(2, True, 5, 2))
            Assert.Equal("6% 1%", Steps(12, False, 5, 2))
            PlcVersionNr = 530
            Assert.Equal("30% 40% 100% 100%", Steps(3, True, 5, 2) & " " & Steps(10, True, 5, 2))
            ThreeStageBurner = True
            Assert.Equal("Off 33% 66% 100% 100%", Steps(0, True, 1, 5))
            Assert.Equal("66% 33% Off Auto Auto 33%", Steps(11, False, 1, 5) & " " & Steps(5, False, 1, 1))
        Finally
            ThreeStageBurner = False
            PlcVersionNr = SavedVersion
            P.UnregisterFromRealtimeClient()
            P.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Alarm scrolling: each call shows the next active alarm from the last shown one on, wrapping
    ''' round; with none active the text is empty.
    ''' </summary>
    <Fact>
    Public Sub ActiveAlarms_ScrollOnFromTheLastShown_AndWrapRound()
        Dim P As Client.usrRoasterSettings = NewPanel()
        Dim Alarms As ArrayList = ServerHarness.GetPrivate(P, "RoasterErrorList")
        Dim ErrorType As Type = GetType(Client.usrRoasterSettings).GetNestedType("clsErrors", Reflection.BindingFlags.NonPublic)
        Dim Scrolled = Function() As String
                           ServerHarness.CallPrivate(P, "ScrollActiveAlarms")
                           Return ServerHarness.GetPrivate(P, "ErrorMsg_Scrolled")
                       End Function
        Try
            For N As Integer = 0 To 4
                Dim A As Object = Activator.CreateInstance(ErrorType, 23 + N, "A" & N)
                ErrorType.GetField("actual_value").SetValue(A, N = 1 Or N = 3)
                Alarms.Add(A)
            Next
            GetType(Client.usrRoasterSettings).GetField("ErrorIndex_Display", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(P, 2)
            Assert.Equal({"A3", "A1", "A3"}, {Scrolled(), Scrolled(), Scrolled()})
            For Each A As Object In Alarms
                ErrorType.GetField("actual_value").SetValue(A, False)
            Next
            Assert.Equal("", Scrolled())
        Finally
            P.UnregisterFromRealtimeClient()
            P.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Fahrenheit: the panel shows temperatures with +32 and the rate of rise as a difference (x1.8
    ''' only); the keypad of a °F control edits and limits in °F and hands back °C.
    ''' </summary>
    <Fact>
    Public Sub Fahrenheit_ShownAndEnteredFromCelsius()
        Dim P As Client.usrRoasterSettings = NewPanel()
        Dim Read As RemoteJob = ServerHarness.GetPrivate(P, "RJ_ReadCurrent")
        Dim UpDn As New Client.usrNumUpDn_Touch With {.EngUnits = "°F", .Minimum = 10, .Maximum = 250, .Value = 100}
        Dim Seen As String = Nothing
        Dim Keypad As Timer = Answering(Sub(F)
                                            Dim K As Client.frmNumKey = TryCast(F, Client.frmNumKey)
                                            If K Is Nothing OrElse K.LBL_Max.Text = "x" Then Return
                                            Seen = ServerHarness.GetPrivate(K, "EditValue") & " " & K.LBL_Min.Text & " " & K.LBL_Max.Text
                                            K.ButtonC.PerformClick()
                                            K.Button5.PerformClick()
                                            K.Button0.PerformClick()
                                            K.Button0.PerformClick()
                                            K.ButtonSave.PerformClick()
                                        End Sub)
        ModeFahrenheit = True
        Try
            Read.JobResults = "180 -999 54 0 0 0 0 0 0 105 105 0 1 0 250 30 0 100 20 10 -999".Split(" "c)
            Read.IsDone = True
            P.Device_is_Online = True
            ServerHarness.CallPrivate(P, "SettingsRefresh_Tick", Nothing, EventArgs.Empty)
            Assert.Equal({"212°F", "68°F", "18.0", "356°F"}, {P.LB_AirAct.Text, P.LB_BeanAct.Text, P.LB_RoRAct.Text, P.LB_Temp_Setp.Text})

            ServerHarness.CallPrivate(UpDn.PictureBox1, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
            Assert.Equal("212 50 482", Seen)
            Assert.Equal(250.0F, UpDn.Value, 3)
        Finally
            ModeFahrenheit = False
            Keypad.Dispose()
            UpDn.Dispose()
            P.UnregisterFromRealtimeClient()
            P.Dispose()
        End Try
    End Sub
End Class
