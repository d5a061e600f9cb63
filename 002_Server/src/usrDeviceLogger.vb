'------------------------------------------------------------------------
Option Explicit On

Imports LogServices.Common
Imports System.Data.SQLite
Imports LogServices.DatabaseDefs

''' <summary>
''' A Windows Forms control that watches one device: it builds trend pens and events from the
''' database, polls their live values and writes trend values to SQLite. Callers set Device_ID,
''' ConnectionType, CpuType and OpcResource, then call StartInstance, which creates the loggers,
''' fills both list views and starts the timers. Timer_Fast reads tag values into the pens, decides
''' whether the device is online and lets the event logger scan for events. Timer_Slow writes pen
''' values to the database while the device is online and not in standby. Standby begins when no
''' event has come for four hours, and any detected event ends it again.
''' </summary>
Public Class usrDeviceLogger

    Public CurrentServerMode As GlobalsCommon.ServerModi
    Public OpcResource As String
    Public EnableDoubleClick As Boolean

    ''' <summary>
    ''' Used as a 1-based row index: the fast timer reads tag row Device_ID - 1 from
    ''' frmMain.DLL_TAGS. The constructor sets it to -1, so a real id must be set before
    ''' StartInstance.
    ''' </summary>
    Public Device_ID As Integer

   <CLSCompliant(False)> _
   Public ConnectionType As LogServices.Common.tConnectionType = LogServices.Common.tConnectionType.plc_ctDll
   <CLSCompliant(False)> _
   Public CpuType As LogServices.Common.tCpuType = LogServices.Common.tCpuType.Moeller_ME

    ''' <summary>
    ''' Set by the fast timer from the SYS pen. It starts as False, so nothing is written to the
    ''' database until a SYS pen shows a recent value change.
    ''' </summary>
    Private Device_Online As Boolean
    Private Device_Standby As Boolean

    ''' <summary>
    ''' Time of the last detected event or reset. Check_Standby_Required compares it with Now.
    ''' </summary>
    Private TS_LastEvent As DateTime
    Private WithEvents EventLogger As clsEventlogger
    Private DataLogger As clsDataLogger

    Private Trender_Analog As New ArrayList   ' Observe: arraylist does not hold duplicate entries

    ''' <summary>
    ''' Example: if the last event was at 08:00, the first slow tick after 12:00 puts the logger
    ''' into standby, unless frmMain.Mode_NoStandby is checked.
    ''' </summary>
    Private Const DATALOGGER_TO_STANDBY_TIME_SEC As Double = 14400 ' 4 hours

    '---------------------------------------------------------------------------------------
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.OpcResource = ""
        ' -1 is the state before configuration.
        Me.Device_ID = -1
        Me.EventLogger = Nothing
        Me.DataLogger = Nothing
        Me.EnableDoubleClick = False
    End Sub

    '---------------------------------------------------------------------------------------
    Public Sub StartInstance()

        ' Both loggers must exist before InitLoggers runs, because InitLoggers calls
        ' EventLogger.Initialize and reads its EventList.
        Me.DataLogger = New clsDataLogger
        Me.DataLogger.DbConnection = GlobalsCommon.DbConnect1

        Me.EventLogger = New clsEventlogger
        Me.EventLogger.Device_ID = Me.Device_ID
        Me.EventLogger.ConnectionType = Me.ConnectionType
        Me.EventLogger.CpuType = Me.CpuType

        ' This fills the rows that RefreshListview and the double-click handlers later use by
        ' position and by id.
        Me.InitLoggers()

        Me.Timer_Slow.Enabled = True
        Me.Timer_Fast.Enabled = True

        ' Sets TS_LastEvent to the start time, so the four-hour standby countdown starts here and
        ' not at DateTime.MinValue.
        Me.Reset_StandbyMode()
    End Sub

    '------------------------------------------------------------------------------------------------------------
    Public WriteOnly Property TrendingInterval() As Integer
        Set(ByVal Value As Integer)
            ' The interval is in milliseconds. A Windows Forms timer rejects values of zero or
            ' less.
            Me.Timer_Slow.Interval = Value
        End Set
    End Property

    '------------------------------------------------------------------------------------------------------------
    Public WriteOnly Property Trending_Go() As Boolean
        Set(ByVal Value As Boolean)
            ' Turning this off also stops event scanning and online detection, since both run only
            ' in the fast tick.
            Me.Timer_Fast.Enabled = Value
            Me.Timer_Slow.Enabled = Value
        End Set
    End Property

    '---------------------------------------------------------------------------------------
    Private Sub InitLoggers()

        Dim reader As SQLiteDataReader
        Dim list As New ArrayList

        ' Clears the view and the pen list together. Their order must match, because
        ' RefreshListview matches rows to pens by position.
        Me.ListView2.Items.Clear()
        Me.Trender_Analog.Clear()

        list.Clear()
        ' 1: trendDef in die Liste aller IDs einlesen
        GlobalsCommon.DbCommand1.CommandText = "SELECT id FROM trenddef"
        ' Uses the shared command object, so no other reader may be open on it while this one
        ' runs.
        reader = GlobalsCommon.DbCommand1.ExecuteReader
        Do While reader.Read
            list.Add(reader.GetInt32(0))
        Loop
        reader.Close()

        ' 2: die Custom-Collection colTrenders füllen und die ListView mit einigen ausgewählten Werten initialisieren
        Dim item As ListViewItem
        Dim Trender As LogServices.Trender
        Dim Str As String

        ' The list holds integer ids. Each one is converted through String and back to build the
        ' Trender from its database row.
        For Each Str In list

            item = New ListViewItem
            Trender = New LogServices.Trender(GlobalsCommon.DbCommand1, CInt(Str))
            item.Text = Trender.Id.ToString
            item.SubItems.Add("")
            item.SubItems.Add(Trender.Description)
            item.SubItems.Add("")
            item.SubItems.Add("")
            Me.ListView2.Items.Add(item)

            ' colTrenders is reached through the type, so it is shared by all instances, and each
            ' call adds to it again.
            LogServices.Trender.colTrenders.Add(Trender)
            Trender_Analog.Add(Trender)
        Next

        ' Liste der zu beobachtenden Events initialisieren
        Me.EventLogger.Initialize(Me.OpcResource)
        Me.ListView3.Items.Clear()
        ' One row is added for each event in EventList, in the same order that RefreshListview
        ' later relies on.
        Dim [single] As clsEventlogger.clsSingleEvent
        For Each [single] In Me.EventLogger.EventList

            item = New ListViewItem
            item.Text = CStr([single].ID)
            item.SubItems.Add("")
            item.SubItems.Add([single].Description)
            item.SubItems.Add("")
            item.SubItems.Add("")
            Me.ListView3.Items.Add(item)
        Next
    End Sub

    '---------------------------------------------------------------------------------------
    Private Sub RefreshListview()

        Dim itm As Integer = 0

        Me.ListView2.BeginUpdate()
        Me.ListView3.BeginUpdate()

        ' Column 3 shows the actual value and column 4 the setpoint, both to one decimal place.
        ' Columns 1 and 2 keep what InitLoggers put there.
        itm = 0
        Dim Trender As LogServices.Trender
        For Each Trender In Me.Trender_Analog
            ' Rows are matched by index, not by id, so this holds only while ListView2 rows and
            ' Trender_Analog were filled in the same order.
            Me.ListView2.Items(itm).SubItems(3).Text = Trender.Actual.ToString("F1")
            Me.ListView2.Items(itm).SubItems(4).Text = Trender.Setpoint.ToString("F1")
            itm += 1
        Next Trender

        itm = 0
        Dim [single] As clsEventlogger.clsSingleEvent
        For Each [single] In Me.EventLogger.EventList
            ' The event's CurrentValue goes into column 3 of the row with the same index.
            Me.ListView3.Items(itm).SubItems(3).Text = [single].CurrentValue.ToString
            itm += 1
        Next [single]

        Me.ListView2.EndUpdate()
        Me.ListView3.EndUpdate()
    End Sub

    '---------------------------------------------------------------------------------------
    Private Sub ListView3_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView3.DoubleClick

        ' Manual changes work only when the host sets EnableDoubleClick. By default they are off.
        If (Me.EnableDoubleClick = False) Then Exit Sub

        Dim ID As Integer = CInt(Me.ListView3.FocusedItem.Text)

        Dim [single] As clsEventlogger.clsSingleEvent
        For Each [single] In Me.EventLogger.EventList
            If ([single].ID = ID) Then
                ' Toggles the value: Value_Off becomes Value_On, and any other value becomes
                ' Value_Off. Only NewValue is set here, and the event logger decides when to apply
                ' it.
                If ([single].CurrentValue = clsEventlogger.TargetValue.Value_Off) Then
                    [single].NewValue = clsEventlogger.TargetValue.Value_On
                Else
                    [single].NewValue = clsEventlogger.TargetValue.Value_Off
                End If
                Exit For
            End If
        Next [single]
    End Sub

    '---------------------------------------------------------------------------------------
    Private Sub ListView2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.DoubleClick

        If (Me.EnableDoubleClick = False) Then Exit Sub

        ' Ids are read from the row text, which InitLoggers set to Trender.Id.
        Dim ID As Integer = CInt(Me.ListView2.FocusedItem.Text)

        Dim Trender As LogServices.Trender
        For Each Trender In Me.Trender_Analog
            If (Trender.Id = ID) Then
                Dim Str_Old As String = CStr(Trender.Actual)
                Try
                    ' The input box shows the old value. Entering the same text changes nothing,
                    ' and any text that cannot be converted to a Double is caught and shown in a
                    ' message box.
                    Dim Str_New As String = InputBox(My.Resources.MSG_NEW_VALUE, , Str_Old)
                    If (Str_New <> Str_Old) Then
                        Trender.Actual = CDbl(Str_New)
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
                Exit For
            End If
        Next Trender
    End Sub

    '---------------------------------------------------------------------------------------
    Private CNT_RefreshListview As Integer

    Private Sub Timer_Fast_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer_Fast.Tick

        Me.CNT_RefreshListview += 1

        ' Each fast tick adds one to the counter, and the list and status label refresh on every
        ' fifth tick but only while the control is visible. With a 200 ms tick, for example, that
        ' is about once a second.
        If (Me.CNT_RefreshListview >= 5 And Me.Visible = True) Then
            Me.RefreshListview()
            Me.CNT_RefreshListview = 0
            If (Me.Device_Online = True) Then
                If (Me.Device_Standby = True) Then
                    Me.Label4.Text = "Online (standby)"
                Else
                    Me.Label4.Text = "Online (active)"
                End If
            Else
                Me.Label4.Text = "Offline"
            End If
        End If

        Dim Trender As LogServices.Trender
        For Each Trender In Me.Trender_Analog

            ' Live tag values are copied only in the 200 ms and 500 ms modes. In every other mode
            ' the pens keep whatever Actual and Setpoint values they already have.
            Select Case (Me.CurrentServerMode)
                Case GlobalsCommon.ServerModi.Mode200msec, GlobalsCommon.ServerModi.Mode500msec

                    Select Case (Me.ConnectionType)

                        Case LogServices.Common.tConnectionType.plc_ctDll, _
                             LogServices.Common.tConnectionType.plc_ctOpc, LogServices.Common.tConnectionType.plc_ctOpcHda, _
                             LogServices.Common.tConnectionType.plc_ctSps
                            ' Row Device_ID - 1 of the tag table belongs to this device. The pen's
                            ' tag ids choose the actual and setpoint columns.
                            Trender.Actual = CDbl(frmMain.DLL_TAGS(Me.Device_ID - 1, Trender.mpt_tag_id).CurrentValue)
                            Trender.Setpoint = CDbl(frmMain.DLL_TAGS(Me.Device_ID - 1, Trender.mpt_tag_id_setp).CurrentValue)

                        Case LogServices.Common.tConnectionType.sim_ctSql
                            ' not yet implemented -> OPC used instead
                    End Select
            End Select

            '------------------------------------------------------------------
            ' Gerät offline ?
            If (Trender.Type = LogServices.DatabaseDefs.PenTypes.PenSource_SYS) Then
                ' The device counts as online only if the SYS pen's value changed in the last 3
                ' seconds. For example, a change 2.5 s ago means online, and one 3 s ago means
                ' offline.
                Me.Device_Online = (Now.Subtract(Trender.LastValueChange).TotalSeconds < 3)
            End If

        Next Trender

        ' Events aktualisieren
        Me.EventLogger.ScanEvents(Me.CurrentServerMode = GlobalsCommon.ServerModi.Simulation)
    End Sub

    '---------------------------------------------------------------------------------------
    Private Sub Timer_Slow_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer_Slow.Tick

        Dim CommitRequired As Boolean = False

        '--------------------------------------------------------------------------------------------------
        '   Kommentar: Flackern vermeiden durch Batch-Update der Listview?
        '   INFO: Das Problem beim Aktualisieren einer Listview ist nicht so sehr das Schreiben der
        '   Property Text selbst, als vielmehr das Auslösen eines Repaint-Vorgangs, das in der Regel
        '   unnötig passiert bzw. bis auf die Werte alles gleich bleibt. Ein Auslösen des Paint-Vorgangs
        '   befindet sich innerhalb der Property Text.
        '   Außerdem können wir der Property 'SubItems.Item.Text' keinen Integer-Wert
        '   zuweisen, somit müssen wir eben eine Typumwandlung vornehmen (z.B. Val() oder CStr()),
        '   was potentiell die Genauigkeit verringert.
        '    3...6..12...7X
        ' 10: let's see how it goes ;-) ... value to be further observed at customer
        '--------------------------------------------------------------------------------------------------

        Call Me.Check_Standby_Required()

        ' Offline or standby skips all database writes, but the fast timer keeps reading values
        ' and scanning events in the meantime.
        If (Me.Device_Online = True And Me.Device_Standby = False) Then

            ' Normales Trendverhalten: aktuelle Werte in Datenbank schreiben

            Dim TransAction As SQLiteTransaction = Nothing
            ' The transaction is used only when the shared connection is open. In that case the
            ' inserts from this tick are committed together in one transaction.
            If (GlobalsCommon.DbConnect1.State = ConnectionState.Open) Then
                TransAction = GlobalsCommon.DbConnect1.BeginTransaction()
            End If

            Dim Trender As LogServices.Trender
            For Each Trender In Me.Trender_Analog
                ' Only internal, RS232 and device-value pens are stored. The SYS pen is used only
                ' to detect whether the device is online.
                If (Trender.Type = PenTypes.PenSource_INTERNAL Or _
                    Trender.Type = PenTypes.PenSource_RS232 Or _
                    Trender.Type = PenTypes.PenSource_DEVICEVALUE) Then

                    Dim TrendPoint As New clsDataLogger.clsTrendPoint
                    TrendPoint.ID = Trender.Id
                    TrendPoint.Timestamp = New LogServices.clsSortableTime(Now, "")
                    TrendPoint.Device_ID = Me.Device_ID
                    ' Each point is stamped with the current time and this device's id. The value
                    ' is narrowed from Double to Single.
                    TrendPoint.Value = CSng(Trender.Actual)
                    ' TextBox1 and CommitRequired are passed to the data logger, and what it does
                    ' with them is up to clsDataLogger.
                    Me.DataLogger.LogData(TrendPoint, Me.TextBox1, CommitRequired)
                End If
            Next Trender

            If (Not IsNothing(TransAction)) Then
                TransAction.Commit()
            End If
        Else
            ' Gerät ist unerreichbar (offline) oder Datalogger ist im Standby-Modus: 
            ' Nichts unternehmen
        End If
    End Sub

    '---------------------------------------------------------------------------------------
    ' Prüfen, ob der Datalogger nun in den Standby-Modus gesetzt werden muss
    Private Sub Check_Standby_Required()

        ' Standby is entered only after more than 14400 seconds with no event. Once set, only
        ' Reset_StandbyMode clears it again.
        If (Now > Me.TS_LastEvent.AddSeconds(DATALOGGER_TO_STANDBY_TIME_SEC)) Then
            ' A checked Mode_NoStandby on the main form keeps the logger active no matter how long
            ' it stays idle.
            If (frmMain.Mode_NoStandby.Checked = False) Then
                Me.Device_Standby = True
            End If
        End If
    End Sub

    '---------------------------------------------------------------------------------------
    Private Sub EventLogger_EventDetected(ByVal ID As Integer, ByVal Value As Boolean) Handles EventLogger.EventDetected

        '-------------------------------------------------------------------------------------------------------
        ' Jedesmal, wenn dieser Event-Handler aufgerufen wird, muss der Datalogger aufgeweckt und wieder in
        ' den Arbeitsmodus versetzt werden !!!
        Me.Reset_StandbyMode()
    End Sub

    '---------------------------------------------------------------------------------------
    Public Sub Reset_StandbyMode()

        ' Der Datalogger wird immer als aktiv vermutet, es sei denn, er hat für einige Stunden nicht reagiert
        Me.Device_Standby = False
        ' Restarts the four-hour idle period, so the next standby is at the earliest four hours
        ' from this moment.
        Me.TS_LastEvent = Now
    End Sub
End Class
