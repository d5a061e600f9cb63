''' <summary>
''' Wraps a trend chart (TrendCore) with a pen list panel, an event list panel and an auto-hiding
''' navigation toolbar, and links all three to the database through the shared DbCommand1/DbReader1
''' pair. Setting PenSelectionQuery fills the pen list from a query. Checking or unchecking a row
''' raises PenSelection, which adds or removes the matching clsTrendPen. Timer1, started in Load
''' only in RunMode with an open connection, refreshes the data, the event list and the cursor
''' values, then redraws. Because DbReader1 is shared, each query closes its reader before the next
''' one runs. Printing switches the chart to print colours and restores the screen colours
''' afterwards.
''' </summary>
Public Class usrTrendMod_Paneled

    ''' <summary>
    ''' Width of the pen panel in SC_Ver1; it is reapplied each time that panel is shown.
    ''' </summary>
    Const Settings_Width As Integer = 200
    ''' <summary>
    ''' Event panel width measured from the right edge: SC_Ver2.SplitterDistance becomes
    ''' SC_Ver2.Width minus this value.
    ''' </summary>
    Const Eventvw_Width As Integer = 280

    ''' <summary>
    ''' Raised after each zoom, pan or timing-mode request so the host can resync its own time
    ''' display.
    ''' </summary>
    Public Event TimeSettingsChanged()
    Public Event KeyboardRequest()
    ''' <summary>
    ''' The control does not change the timing mode itself; it only asks the host to do so through
    ''' this event.
    ''' </summary>
    Public Event TimingModusChangeRequest()

    ''' <summary>
    ''' Passed to every clsTrendPen created here, both the default pens and the pens checked in the
    ''' pen panel.
    ''' </summary>
    Public Device_ID As Integer

    ''' <summary>
    ''' Makes LoadDefaultPens run at most once, even if Load fires again.
    ''' </summary>
    Private DefaultPensAreLoaded As Boolean
    ''' <summary>
    ''' Cached Y range; LoadDefaultPens copies it onto the event pen it creates.
    ''' </summary>
    Private mY_Min As Single
    Private mY_Max As Single
    Private mTimeNavEnable As Boolean
    Private mEventPanelEnable As Boolean
    ''' <summary>
    ''' Last query accepted by PenSelectionQuery; a rejected value leaves it unchanged.
    ''' </summary>
    Private mPenSelectionQuery As String


    ''' <summary>
    ''' Holds the same ListViewItems that PenSelectionQuery puts into LB_Pens, and is cleared
    ''' together with that list.
    ''' </summary>
    Private arrPenList As New ArrayList

    ''' <summary>
    ''' The setter pushes the new minimum onto every pen currently in TrendCore.TrendPens. Pens
    ''' added later do not get it from this setter.
    ''' </summary>
    Public Property Y_Min() As Single
        Get
            Return mY_Min
        End Get
        Set(ByVal value As Single)
            mY_Min = value
            For Each p As clsTrendPen In TrendCore.TrendPens
                p.Value_Min = value
            Next

        End Set
    End Property

    ''' <summary>
    ''' Same as Y_Min, but for the upper limit of every current pen.
    ''' </summary>
    Public Property Y_Max() As Single
        Get
            Return mY_Max
        End Get
        Set(ByVal value As Single)
            mY_Max = value
            For Each p As clsTrendPen In TrendCore.TrendPens
                p.Value_Max = value
            Next

        End Set
    End Property

    ''' <summary>
    ''' This property and the ones that follow hold no state of their own; they read and write
    ''' TrendCore directly.
    ''' </summary>
    Public Property Y_Eng_Units() As String
        Get
            Return TrendCore.Y_Eng_Units
        End Get
        Set(ByVal value As String)
            TrendCore.Y_Eng_Units = value
        End Set
    End Property

    Public Property Y_NrOfTicks() As Integer
        Get
            Return TrendCore.Y_NrOfTicks
        End Get
        Set(ByVal value As Integer)
            TrendCore.Y_NrOfTicks = value
        End Set
    End Property

    Public Property X_NrOfTicks() As Integer
        Get
            Return TrendCore.X_NrOfTicks
        End Get
        Set(ByVal value As Integer)
            TrendCore.X_NrOfTicks = value
        End Set
    End Property

    Public Property TrendTitle() As String
        Get
            Return TrendCore.TrendTitle
        End Get
        Set(ByVal value As String)
            TrendCore.TrendTitle = value
        End Set
    End Property


    ''' <summary>
    ''' Disabling also greys out the whole ToolStrip1, and makes the AreaZoom and AreaPan handlers
    ''' ignore mouse zoom and pan.
    ''' </summary>
    Public Property TimeNavigationEnable() As Boolean
        Get
            Return mTimeNavEnable
        End Get
        Set(ByVal value As Boolean)
            mTimeNavEnable = value
            ToolStrip1.Enabled = value
        End Set
    End Property


    ''' <summary>
    ''' Disabling also blocks the toggle button and shrinks the event panel to zero width. Enabling
    ''' does not restore the width; ToolStripButton10_Click resets the splitter when the panel is
    ''' shown again.
    ''' </summary>
    Public Property EventPanelEnable() As Boolean
        Get
            Return mEventPanelEnable
        End Get
        Set(ByVal value As Boolean)
            mEventPanelEnable = value
            ToolStripButton10.Enabled = value
            If Not value Then
                TrModEventPanel.Width = 0
            End If
        End Set
    End Property


    ''' <summary>
    ''' The query must return the pen id as Int32 in column 0 and its description as a string in
    ''' column 1. Each row becomes a list item: text is the description, SubItems(1) is left empty
    ''' for cursor values, SubItems(2) is the id as text. Other methods find pens by matching
    ''' SubItems(2).Text.
    ''' </summary>
    Public Property PenSelectionQuery() As String
        Get
            Return mPenSelectionQuery
        End Get
        Set(ByVal value As String)
            Dim idx As Integer = 0

            ' With no open connection or a Nothing value, the setter exits before touching the
            ' stored query or the list.
            If ((Not DbConnectionOpen) Or (IsNothing(value))) Then Exit Property

            mPenSelectionQuery = value

            arrPenList.Clear()

            ' BeginUpdate/EndUpdate stop the list from repainting once per added row.
            TrModPenPanel.LB_Pens.BeginUpdate()
            TrModPenPanel.LB_Pens.Items.Clear()

            DbCommand1.CommandText = value
            DbReader1 = DbCommand1.ExecuteReader
            Do While DbReader1.Read
                Dim lvi As New ListViewItem
                lvi.Text = DbReader1.GetString(1)
                lvi.SubItems.Add("")
                lvi.SubItems.Add(CStr(DbReader1.GetInt32(0)))
                ' The colour follows the row position: the first row gets PenColors(0), the second
                ' PenColors(1). PenSelection later receives the same index, so the line colour
                ' matches the list text colour.
                lvi.ForeColor = usrTrendPenPanel.PenColors(idx)
                TrModPenPanel.LB_Pens.Items.Add(lvi)
                idx = idx + 1
                arrPenList.Add(lvi)
            Loop
            ' The reader must be closed here because DbReader1 is reused by the next query
            ' anywhere in the control.
            DbReader1.Close()

            TrModPenPanel.LB_Pens.EndUpdate()

        End Set
    End Property

    ''' <summary>
    ''' Looks up the most recent eventlog entry with event_id 100 or 103 that lies before the end
    ''' time of the first pen in TrendPens. Returns a default DateTime (zero ticks) when the
    ''' connection is closed, there are no pens, or no row matches. Each call runs one query, and
    ''' both Timer1_Tick and RefreshCursorValues call it.
    ''' </summary>
    Public ReadOnly Property TS_NearestRecipeStart() As DateTime
        Get
            Dim rval As New DateTime

            If (DbConnectionOpen) Then
                If (TrendCore.TrendPens.Count > 0) Then
                    ' The pen end time is turned into the sortable string form that
                    ' event_timestamp is compared against.
                    Dim TS_PenEnd As String = New LogServices.clsSortableTime(CType(TrendCore.TrendPens.Item(0), clsTrendPen).Time_End, "").TS
                    DbCommand1.CommandText = "SELECT event_timestamp, event_param FROM eventlog WHERE (event_id = 100" & _
                                             " OR event_id = 103" & _
                                             ") AND event_timestamp < " & TS_PenEnd & " ORDER BY event_timestamp DESC LIMIT 1"
                    DbReader1 = DbCommand1.ExecuteReader
                    If DbReader1.Read Then
                        ' The stored Int64 timestamp is turned back into a DateTime through
                        ' clsSortableTime.
                        rval = New LogServices.clsSortableTime(New DateTime(1980, 1, 1), CStr(DbReader1.GetInt64(0))).DT
                    End If
                    DbReader1.Close()
                End If
            End If

            Return rval
        End Get
    End Property


    ''' <summary>
    ''' Both side panels start collapsed. Database work (default pens and the refresh timer) happens
    ''' only in RunMode with an open connection.
    ''' </summary>
    Private Sub usrTrendMod_Paneled_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        SC_Ver1.SplitterDistance = Settings_Width
        SC_Ver2.SplitterDistance = SC_Ver2.Width - Eventvw_Width

        SC_Ver1.Panel1Collapsed = True
        SC_Ver2.Panel2Collapsed = True
        ' Screen colours are applied before LoadDefaultPens, so the pen loop in PresetColors sees
        ' only pens that already exist at this point.
        PresetColors(False)
        SetButtonTimeAxisMode()

        If (RunMode And DbConnectionOpen) Then
            If (Not DefaultPensAreLoaded) Then
                LoadDefaultPens()
                DefaultPensAreLoaded = True
            End If
            Timer1.Enabled = True
        End If

    End Sub

    Private Sub usrTrendMod_Paneled_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Centres the toolbar. For example, a control 800 wide with a toolbar 300 wide gives Left
        ' = 400 - 150 = 250.
        ToolStrip1.Left = CInt(Me.Width / 2 - ToolStrip1.Width / 2)
    End Sub

    ''' <summary>
    ''' Rebuilds TrendPens from scratch. It adds the event pen with ID -1 plus the pen from the
    ''' first trenddef row with trend_type 7. Only that first row is read, because the read is an If
    ''' and not a loop.
    ''' </summary>
    Private Sub LoadDefaultPens()
        Dim TrendPenList As New ArrayList, p As clsTrendPen
        TrendCore.TrendPens.Clear()

        'standard event pen
        p = New clsTrendPen(-1, Device_ID, clsTrendPen.tPenTypes.EventPen)
        ' The event pen takes the cached Y range, so set Y_Min and Y_Max before Load if they
        ' matter.
        p.Value_Min = mY_Min
        p.Value_Max = mY_Max
        p.View_NrHours = NrOfHours_Default
        TrendCore.AddPen(p)

        TrendPenList.Clear()

        'pens required by GUI
        DbCommand1.CommandText = "SELECT id FROM trenddef WHERE trend_type=7"
        DbReader1 = DbCommand1.ExecuteReader
        If DbReader1.Read Then
            TrendPenList.Add(DbReader1.GetInt32(0))
        End If
        DbReader1.Close()
        For Each idx As String In TrendPenList
            p = New clsTrendPen(CInt(idx), Device_ID, clsTrendPen.tPenTypes.DefaultPen)
            ' The pen is created as a DefaultPen and then retyped. Loops that filter on DefaultPen
            ' (CSV columns, legend) skip it, while CSV_Export and RefreshCursorValues find it by
            ' the WorkOrderNrPen type.
            p.PenType = clsTrendPen.tPenTypes.WorkOrderNrPen
            TrendCore.AddPen(p)
        Next

    End Sub


    ''' <summary>
    ''' The data refresh runs first so the event list and cursor values read fresh DataArrays.
    ''' NoRefresh_Trend suppresses only the offset update and the redraw.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        TrendCore.Enabled = Me.Enabled
        TrendCore.Trend_DataRefresh()
        RefreshEventlist()
        RefreshCursorValues()

        If Not NoRefresh_Trend Then

            If (My.Settings.TimeAxisMode_Relative) Then
                ' In relative mode the time axis counts from the nearest recipe start. If none is
                ' found, the offset is the zero DateTime, the same as absolute mode.
                TrendCore.TimeAxisOffset = TS_NearestRecipeStart 'start of recipe
            Else
                TrendCore.TimeAxisOffset = New DateTime(0) 'absolute time
            End If
            TrendCore.Trend_Redraw()
        End If
    End Sub

    ''' <summary>
    ''' Writes one CSV row per data point of the WorkOrderNrPen. Each row holds the date, the time,
    ''' the work order value, and then every DefaultPen's value at that timestamp. Without a
    ''' WorkOrderNrPen, nothing is written and no message is shown, even though the file dialog was
    ''' accepted.
    ''' </summary>
    Public Sub CSV_Export()

        Dim oSFD As New SaveFileDialog, dr As DialogResult
        Dim p As clsTrendPen, WoP As clsTrendPen = Nothing
        Dim pt As clsTrendPen.clsTrendPoint
        Dim LineBuffer As String

        oSFD.Filter = "Comma Separated Files (*.csv)|*.csv|All Files (*.*)|*.*"
        oSFD.DefaultExt = ".csv"
        oSFD.FileName = "untitled.csv"
        oSFD.RestoreDirectory = True  'restore last opened directory

        dr = oSFD.ShowDialog()

        If (dr <> Windows.Forms.DialogResult.OK) Then Exit Sub

        Dim IFNR As Integer

        ' Lets the closed dialog repaint before the wait cursor and the long export start.
        Application.DoEvents()
        Cursor.Current = Cursors.WaitCursor

        'find wordorder/subrecipe nr pen
        For Each p In TrendCore.TrendPens
            If (p.PenType = clsTrendPen.tPenTypes.WorkOrderNrPen) Then
                WoP = p
            End If
        Next

        If (Not (IsNothing(WoP))) Then

            ' Uses VB file-number I/O, so the number must come from FreeFile and be released with
            ' FileClose.
            IFNR = FreeFile()

            Try
                FileOpen(IFNR, oSFD.FileName, OpenMode.Output, OpenAccess.Write)

                'column headers
                Dim Delim As String = My.Application.Culture.TextInfo.ListSeparator

                LineBuffer = "Date" & Delim & "Time" & Delim & "WordOrderNr" & Delim

                For Each p In TrendCore.TrendPens
                    If (p.PenType = clsTrendPen.tPenTypes.DefaultPen) Then
                        DbCommand1.CommandText = "SELECT trend_desc FROM trenddef WHERE id=" & p.ID
                        DbReader1 = DbCommand1.ExecuteReader
                        If DbReader1.Read Then
                            LineBuffer = LineBuffer & DbReader1.GetString(0)
                        End If
                        DbReader1.Close()

                        ' The delimiter is appended even when no description row is found, so
                        ' header columns stay aligned with the value columns.
                        LineBuffer = LineBuffer & Delim
                    End If
                Next
                PrintLine(IFNR, LineBuffer)

                ' The same DefaultPen loop order is used for header and rows, so each value lands
                ' under its own heading. For example, with ';' and two pens a row reads
                ' date;time;1234;56.7;80.0; including the trailing delimiter.
                For Each pt In WoP.DataArray

                    LineBuffer = pt.Timestamp.ToString("d") & Delim
                    LineBuffer = LineBuffer & pt.Timestamp.ToString("T") & Delim
                    ' The work order value is written with no decimals (F0); pen values below use
                    ' one decimal (F1).
                    LineBuffer = LineBuffer & WoP.Value_At_TimeStamp(pt.Timestamp).ToString("F0") & Delim

                    For Each p In TrendCore.TrendPens
                        If (p.PenType = clsTrendPen.tPenTypes.DefaultPen) Then
                            LineBuffer = LineBuffer & p.Value_At_TimeStamp(pt.Timestamp).ToString("F1") & Delim
                        End If
                    Next

                    PrintLine(IFNR, LineBuffer)

                Next

                FileClose(IFNR)

                MsgBox(My.Resources.Strings.INF_EXPORT_SUCCESS, MsgBoxStyle.Information)

            Catch ex As Exception
                ' On failure only the shared reader is closed here before the error message.
                If IsSomething(DbReader1) Then DbReader1.Close()
                Cursor.Current = Cursors.Default
                MsgBox(My.Resources.Strings.INF_EXPORT_FAILED & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
            End Try

            ' Also runs after a caught failure, so the cursor is reset either way.
            Cursor.Current = Cursors.Default

        End If

    End Sub

    ''' <summary>
    ''' Mirrors the first EventPen's events into the event list, newest on top. The first DataArray
    ''' element's SEQ is taken as the lowest and the last as the highest.
    ''' </summary>
    Private Sub RefreshEventlist()

        For Each p As clsTrendPen In TrendCore.TrendPens
            If (p.PenType = clsTrendPen.tPenTypes.EventPen) Then

                Dim NrOfEvents As Integer = p.DataArray.Count

                If (NrOfEvents > 0) Then
                    Dim MinEvent As Integer = CType(p.DataArray(0), clsTrendPen.clsTrendEvent).SEQ
                    Dim MaxEvent As Integer = CType(p.DataArray(NrOfEvents - 1), clsTrendPen.clsTrendEvent).SEQ
                    Dim NrOfListviewItems As Integer = TrModEventPanel.ListView1.Items.Count

                    If (NrOfListviewItems > 0) Then
                        ' Skips the rebuild when the top row already shows the highest SEQ and the
                        ' bottom row the lowest. For example, events 10..25 give a top row of 25
                        ' and a bottom row of 10; the next tick with the same range changes
                        ' nothing.
                        If ((TrModEventPanel.ListView1.Items.Item(0).Text = MaxEvent) And _
                             (TrModEventPanel.ListView1.Items.Item(NrOfListviewItems - 1).Text = MinEvent)) Then
                            Exit Sub
                        End If
                    End If

                    TrModEventPanel.ListView1.BeginUpdate()
                    TrModEventPanel.ListView1.Items.Clear()

                    For Each ev As clsTrendPen.clsTrendEvent In p.DataArray
                        Dim lvi As New ListViewItem
                        lvi.Text = CStr(ev.SEQ)
                        lvi.SubItems.Add(CStr(ev.ID))
                        lvi.SubItems.Add(ev.Description)
                        lvi.SubItems.Add(CStr(ev.SignalLevel))
                        lvi.SubItems.Add(ev.Parameter)
                        lvi.SubItems.Add(CStr(ev.Timestamp))

                        lvi.ForeColor = Color.Black
                        lvi.ToolTipText = ev.Parameter

                        ' Inserting each item at index 0 reverses the DataArray order, which is
                        ' why the top row is compared with MaxEvent.
                        TrModEventPanel.ListView1.Items.Insert(0, lvi) 'add as first entry
                    Next
                    TrModEventPanel.ListView1.EndUpdate()

                Else
                    ' An empty event pen clears the list.
                    TrModEventPanel.ListView1.Items.Clear()
                End If
                ' Only the first EventPen found is used.
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes each pen's value at the cursor into SubItems(1) of its list row, matched by id. It
    ''' then builds the cursor comment shown on the chart. abs_timebase is always True here, so only
    ''' TrendCursor_On decides between a value and an empty cell.
    ''' </summary>
    Private Sub RefreshCursorValues()

        Dim abs_timebase As Boolean = True

        'first update values on LB_Pen
        For Each p As clsTrendPen In TrendCore.TrendPens
            For Each lvi As ListViewItem In TrModPenPanel.LB_Pens.Items
                If (lvi.SubItems(2).Text = p.ID) Then
                    If (TrendCore.TrendCursor_On And abs_timebase) Then
                        ' Units containing a degree sign go through Value_C_or_F. Units containing
                        ' "qv" are divided by Eng_Ratio and go through TranslatePower. Everything
                        ' else is shown with no decimals plus the units.
                        If p.Eng_Units.Contains("°") Then
                            lvi.SubItems(1).Text = Value_C_or_F(p.Value_At_TimeStamp(TrendCore.TrendCursor_Time), True, False)
                        ElseIf (p.Eng_Units.Contains("qv")) Then
                            lvi.SubItems(1).Text = TranslatePower(p.Value_At_TimeStamp(TrendCore.TrendCursor_Time) / p.Eng_Ratio, PwrResolution_By_Version, True)
                        Else
                            lvi.SubItems(1).Text = p.Value_At_TimeStamp(TrendCore.TrendCursor_Time).ToString("F0") & " " & p.Eng_Units
                        End If
                    Else
                        lvi.SubItems(1).Text = ""
                    End If
                    Exit For
                End If
            Next
        Next

        'next: get workorder or subrecipe nr
        Dim iWorkorderNr As Integer = -1
        For Each p As clsTrendPen In TrendCore.TrendPens
            If (p.PenType = clsTrendPen.tPenTypes.WorkOrderNrPen) Then
                iWorkorderNr = p.Value_At_TimeStamp(TrendCore.TrendCursor_Time)
            End If
        Next

        'last: show timestamps
        TrendCore.TrendCursor_Comment = "Time: " & TrendCore.TrendCursor_Time.ToString("HH:mm.ss")

        If (My.Settings.TimeAxisMode_Relative) Then
            ' The delta is shown only within two hours of the recipe start. For example, cursor
            ' 10:45:00 and start 10:00:00 give 45 minutes, which is appended. If no start is
            ' found, the default DateTime gives a huge delta and nothing is appended.
            Dim DeltaTS As TimeSpan = TrendCore.TrendCursor_Time.Subtract(TS_NearestRecipeStart)
            If (DeltaTS.TotalHours < 2) Then TrendCore.TrendCursor_Comment = (TrendCore.TrendCursor_Comment & vbCrLf & "Δ: " & clsRecipe_by_RoR.TypicalTimeSpanString(DeltaTS.TotalSeconds))
        End If

    End Sub


    ''' <summary>
    ''' Checks only the rows that are still unchecked; rows already checked are left alone.
    ''' </summary>
    Public Sub ShowAllPens()
        For Each lvi As ListViewItem In TrModPenPanel.LB_Pens.Items
            If (Not lvi.Checked) Then lvi.Checked = True
        Next
    End Sub


    ''' <summary>
    ''' With AddToSelection, only the first row whose id matches gets checked and the others stay as
    ''' they are. Otherwise the matching rows are checked and every other row is unchecked.
    ''' </summary>
    Public Sub ShowPenByID(ByVal ID As Integer, ByVal AddToSelection As Boolean)

        If (AddToSelection) Then
            'add identifed pen(s) to selection
            For Each lvi As ListViewItem In TrModPenPanel.LB_Pens.Items
                If (lvi.SubItems(2).Text = ID) Then
                    If (Not lvi.Checked) Then lvi.Checked = True
                    Exit For
                End If
            Next

        Else

            'select identified pen(s) only
            For iPass As Integer = 1 To 2

                'first pass --> add to selection, second pass --> remove irrelevant items from selection 
                For Each lvi As ListViewItem In TrModPenPanel.LB_Pens.Items
                    ' SubItems(2).Text is compared with the Integer ID through VB's implicit
                    ' conversion.
                    If (lvi.SubItems(2).Text = ID) Then
                        If (Not lvi.Checked) Then lvi.Checked = True
                    Else
                        If (lvi.Checked) Then lvi.Checked = False
                    End If
                Next

            Next

        End If

    End Sub

    ''' <summary>
    ''' Returns the ids of the checked rows, each followed by ';'. For example, rows 3 and 7 give
    ''' "3;7;". No checked rows give an empty string.
    ''' </summary>
    Public Function GetSelectedPens() As String
        Dim rval As String = ""

        For Each lvi As ListViewItem In TrModPenPanel.LB_Pens.Items
            If (lvi.Checked) Then
                rval = rval & lvi.SubItems(2).Text & ";"
            End If
        Next

        Return rval
    End Function


    ''' <summary>
    ''' Index is the row position in LB_Pens. The pen's colour, thickness and dash style are all
    ''' picked by it, matching the text colour set in PenSelectionQuery. Unchecking removes the pen
    ''' by ID only.
    ''' </summary>
    Private Sub TrModPenPanel_PenSelection(ByVal Index As Integer, ByVal ID As Integer, ByVal Checked As Boolean) Handles TrModPenPanel.PenSelection


        If (Checked) Then
            'Add Pen
            Dim p As New clsTrendPen(ID, Device_ID, clsTrendPen.tPenTypes.DefaultPen)

            p.PenColor = usrTrendPenPanel.PenColors(Index)
            p.PenThickness = TrModPenPanel.PenThicknesses(Index)
            p.PenDashStyle = TrModPenPanel.PenDashStyles(Index)

            TrendCore.AddPen(p)
        Else
            'Remove Pen
            TrendCore.RemovePen(ID)
        End If

    End Sub


    Private Sub TrendCore_AreaZoom(ByVal ZoomStart As System.DateTime, ByVal ZoomEnd As System.DateTime) Handles TrendCore.AreaZoom
        'zoom requested through selecting time range with mouse
        If (TimeNavigationEnable) Then
            ' PanAndZoom takes the end time first and the start time second.
            TrendCore.PanAndZoom(ZoomEnd, ZoomStart)
            RaiseEvent TimeSettingsChanged()
        End If
    End Sub

    Private Sub TrendCore_AreaPan(ByVal NewEndTime As System.DateTime) Handles TrendCore.AreaPan
        'pan requested through dragging trend area with the mouse
        If (TimeNavigationEnable) Then
            ' A pan passes only a new end time; the second argument is Nothing.
            TrendCore.PanAndZoom(NewEndTime, Nothing)
            RaiseEvent TimeSettingsChanged()
        End If
    End Sub


    ''' <summary>
    ''' Values are recomputed before the redraw so the new cursor comment appears in the same frame.
    ''' </summary>
    Private Sub TrendCore_TrendCursorPositionChanged() Handles TrendCore.TrendCursorPositionChanged
        RefreshCursorValues()
        TrendCore.Trend_Redraw()
    End Sub


    Private Sub TrendCore_TimingModusChanged() Handles TrendCore.TimingModusChanged

        ' In the Recipe_Rec_or_Play timing mode, buttons 2 to 7 (zoom and pan) are disabled.
        Dim EnableZoomPanActions As Boolean = Not (TrendCore.TimingModus = clsTrendPen.tTimingModus.Recipe_Rec_or_Play)
        ToolStripButton2.Enabled = EnableZoomPanActions
        ToolStripButton3.Enabled = EnableZoomPanActions
        ToolStripButton4.Enabled = EnableZoomPanActions
        ToolStripButton5.Enabled = EnableZoomPanActions
        ToolStripButton6.Enabled = EnableZoomPanActions
        ToolStripButton7.Enabled = EnableZoomPanActions

    End Sub

    ''' <summary>
    ''' Moves the chart cursor to the clicked event's timestamp.
    ''' </summary>
    Private Sub TrModEventPanel_EventSelected(ByVal Timestamp As System.DateTime) Handles TrModEventPanel.EventSelected
        TrendCore.TrendCursor_Time = Timestamp
        TrendCore.Trend_Redraw()
    End Sub

    Private Sub ToolStripButton13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton13.Click

        If (frmSessionSelect.ShowDialog = Windows.Forms.DialogResult.OK) Then

            ' The selected session must span a positive number of minutes; otherwise a warning is
            ' shown and nothing changes.
            If (frmSessionSelect.time_end.Subtract(frmSessionSelect.time_start).TotalMinutes > 0) Then

                ' The margin is in minutes: 2/60 minute is two seconds. A 30-minute session gives
                ' (30 + 0.0333) / 60, about 0.5006 hours, as Zoom's second argument. The end is
                ' then pushed out by half the margin, one second.
                Dim marge As Single = CSng(2 / 60)
                TrendCore.Zoom(100, CSng((frmSessionSelect.time_end.Subtract(frmSessionSelect.time_start).TotalMinutes + marge) / 60))
                TrendCore.PanAndZoom(frmSessionSelect.time_end.AddMinutes(marge / 2), New DateTime)
                RaiseEvent TimeSettingsChanged()

            Else
                MsgBox(My.Resources.Strings.STR_INVALID_PERIOD, MsgBoxStyle.Exclamation)
                Exit Sub
            End If

        End If

    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        SC_Ver1.Panel1Collapsed = Not SC_Ver1.Panel1Collapsed

        ' When the pen panel is shown, its list takes the chart's background colour and the fixed
        ' width is reapplied.
        If Not SC_Ver1.Panel1Collapsed Then
            TrModPenPanel.LB_Pens.BackColor = TrendCore.CurrentTrendBackgroundColor
            SC_Ver1.SplitterDistance = Settings_Width
        End If

    End Sub

    ''' <summary>
    ''' Each navigation button notifies the host and restarts the auto-hide timer, so the toolbar
    ''' panel stays visible while it is in use.
    ''' </summary>
    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        TrendCore.Zoom(50, Nothing)
        RaiseEvent TimeSettingsChanged()
        RefrehAutoHideTimer()
    End Sub

    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        TrendCore.Zoom(200, Nothing)
        RaiseEvent TimeSettingsChanged()
        RefrehAutoHideTimer()
    End Sub

    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        TrendCore.Pan_Left(1)
        RaiseEvent TimeSettingsChanged()
        RefrehAutoHideTimer()
    End Sub

    Private Sub ToolStripButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click
        TrendCore.Pan_Left(0.1)
        RaiseEvent TimeSettingsChanged()
        RefrehAutoHideTimer()
    End Sub

    Private Sub ToolStripButton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton6.Click
        TrendCore.Pan_Right(0.1)
        RaiseEvent TimeSettingsChanged()
        RefrehAutoHideTimer()
    End Sub


    Private Sub ToolStripButton7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton7.Click
        TrendCore.Pan_Right(1)
        RaiseEvent TimeSettingsChanged()
        RefrehAutoHideTimer()
    End Sub

    Private Sub ToolStripButton8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton8.Click
        RaiseEvent TimingModusChangeRequest()
        RaiseEvent TimeSettingsChanged()
        RefrehAutoHideTimer()
    End Sub

    ''' <summary>
    ''' Turning the cursor off makes RefreshCursorValues blank the value column on its next run.
    ''' </summary>
    Private Sub ToolStripButton9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton9.Click
        TrendCore.TrendCursor_On = Not TrendCore.TrendCursor_On
        RefrehAutoHideTimer()
    End Sub


    Private Sub ToolStripButton10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton10.Click
        SC_Ver2.Panel2Collapsed = Not SC_Ver2.Panel2Collapsed

        ' As with the pen panel, showing the event panel copies the chart background and resets
        ' its width from the right edge.
        If Not SC_Ver2.Panel2Collapsed Then
            TrModEventPanel.ListView1.BackColor = TrendCore.CurrentTrendBackgroundColor
            SC_Ver2.SplitterDistance = SC_Ver2.Width - Eventvw_Width
        End If

        RefrehAutoHideTimer()
    End Sub

    Private Sub ToolStripButton11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton11.Click
        RaiseEvent KeyboardRequest()
    End Sub

    ''' <summary>
    ''' Switches between print colours (black on paper) and the screen colours from usrTrendCore.
    ''' Only pens already in TrendPens are adjusted: the event pen (ID -1) gets a comment brush, and
    ''' pens with ID 1 or 14 get gray for print or white for the screen.
    ''' </summary>
    Private Sub PresetColors(ByVal Printer As Boolean)

        If (Printer) Then

            Me.TrendCore.LabelBrush = New SolidBrush(Color.Black)
            Me.TrendCore.AxisPen = New Pen(Color.Black, 2)
            Me.TrendCore.TickPen = New Pen(Color.Black, 1)
            Me.TrendCore.GridPen = New Pen(Color.Black, 1)

            For Each tp As clsTrendPen In TrendCore.TrendPens
                Select Case tp.ID
                    Case -1 'Event pen
                        tp.CommentBrush = New SolidBrush(Color.Black)
                    Case 1, 14
                        tp.PenColor = Color.Gray
                End Select
            Next

        Else

            Me.TrendCore.LabelBrush = New SolidBrush(usrTrendCore.AxisTextPenColor)
            Me.TrendCore.AxisPen = New Pen(usrTrendCore.AxisLinePenColor, 2)
            Me.TrendCore.TickPen = New Pen(usrTrendCore.AxisLinePenColor, 1)
            ' On screen the grid pen is 2 wide, while the print grid pen above is 1 wide.
            Me.TrendCore.GridPen = New Pen(usrTrendCore.GridLinePenColor, 2)

            For Each tp As clsTrendPen In TrendCore.TrendPens
                Select Case tp.ID
                    Case -1 'Event pen
                        tp.CommentBrush = New SolidBrush(Color.LightBlue)
                    Case 1, 14
                        tp.PenColor = Color.White
                End Select
            Next

        End If

    End Sub

    Public Sub PrintTrend()

        Dim oPD As New System.Windows.Forms.PrintDialog

        oPD.Document = Me.PrintDocument1

        ' Printing runs PrintDocument1_PrintPage; any exception is shown in full in a message box.
        If oPD.ShowDialog = Windows.Forms.DialogResult.OK Then

            Try
                Me.PrintDocument1.Print()
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' The preview also renders through PrintDocument1_PrintPage.
    ''' </summary>
    Public Sub PrintPreview()

        Try
            Dim frm As New System.Windows.Forms.PrintPreviewDialog
            frm.Document = Me.PrintDocument1
            frm.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Page settings are stored on PrintDocument1, so they apply to later PrintTrend and
    ''' PrintPreview calls.
    ''' </summary>
    Public Sub PrintPageSetup()

        Try
            Dim frm As New System.Windows.Forms.PageSetupDialog
            frm.Document = Me.PrintDocument1
            frm.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

    End Sub


    ''' <summary>
    ''' Draws a fixed 500 by 300 chart at the top-left of the page margins, then the legend below
    ''' it, all on a single page.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        Dim ClientArea As New RectangleF

        Try

            e.Graphics.PageScale = 1

            ClientArea.Width = 500
            ClientArea.Height = 300
            ClientArea.X = e.MarginBounds.X
            ClientArea.Y = e.MarginBounds.Y
            PresetColors(True)

            'draw semi-transparent logo on background first
            Dim LogoScale As Single = ClientArea.Height / My.Resources.Giesenlogo_Transp_300x100_opacity_13.Height * 0.5
            LogoScale = Math.Min(LogoScale, 2.5) 'don't scale larger than 2.5
            Dim LogoX As Integer = CInt((ClientArea.Width / 2) - (My.Resources.Giesenlogo_Transp_300x100_opacity_13.Width * LogoScale / 2) + ClientArea.X)
            Dim LogoY As Integer = CInt((ClientArea.Height / 2) - (My.Resources.Giesenlogo_Transp_300x100_opacity_13.Height * LogoScale / 2) + ClientArea.Y)
            e.Graphics.DrawImage(My.Resources.Giesenlogo_Transp_300x100_opacity_13, LogoX, LogoY, My.Resources.Giesenlogo_Transp_300x100_opacity_13.Width * LogoScale, My.Resources.Giesenlogo_Transp_300x100_opacity_13.Height * LogoScale)

            For Each p As clsTrendPen In TrendCore.TrendPens
                ' Pens are painted before the axes so the axis lines are drawn over them.
                p.Paint(e.Graphics, ClientArea, False, True)
            Next
            TrendCore.DrawStaticAxis(e.Graphics, ClientArea)

            TrendCore.DrawTimeBase(e.Graphics, ClientArea)
            ' The legend starts 50 units below the chart area.
            ClientArea.Y = ClientArea.Y + (ClientArea.Height + 50)
            DrawLegend(e.Graphics, ClientArea)
            ' Screen colours are restored after drawing, because PresetColors(True) changed the
            ' shared TrendCore pens.
            PresetColors(False)
            e.HasMorePages = False

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Draws one legend line per DefaultPen that has a trenddef description. Each line has an
    ''' 11.25-unit colour square (0.75 times the 15-unit line height) and the text 15 units to the
    ''' right. Pens without a description take no line.
    ''' </summary>
    Public Sub DrawLegend(ByVal g As Graphics, ByVal ClientArea As RectangleF)

        Dim f As New Font("Tahoma", 10, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim LineNr As Integer = 0
        Dim LineHeight As Single = 15

        For Each p As clsTrendPen In TrendCore.TrendPens
            Dim PenText As String = ""
            Dim SolidColor As Color

            If (p.PenType = clsTrendPen.tPenTypes.DefaultPen) Then
                DbCommand1.CommandText = "SELECT trend_desc FROM trenddef WHERE id=" & p.ID
                DbReader1 = DbCommand1.ExecuteReader
                If DbReader1.Read Then
                    SolidColor = p.PenColor
                    PenText = DbReader1.GetString(0)
                End If
                DbReader1.Close()
            End If

            If (PenText.Length > 0) Then
                Dim X As Single = ClientArea.X
                Dim Y As Single = ClientArea.Y + (LineNr * LineHeight)
                Dim s As New SolidBrush(SolidColor)

                g.FillRectangle(s, X, Y, CSng(0.75 * LineHeight), CSng(0.75 * LineHeight))
                g.DrawRectangle(Pens.Black, X, Y, CSng(0.75 * LineHeight), CSng(0.75 * LineHeight))
                g.DrawString(PenText, f, Brushes.Black, X + LineHeight, Y)
                s.Dispose()

                LineNr = LineNr + 1
            End If

        Next
        f.Dispose()
    End Sub


    ''' <summary>
    ''' Turning Timer2 off and on again restarts its interval, which pushes the auto-hide back.
    ''' </summary>
    Private Sub RefrehAutoHideTimer()
        Timer2.Enabled = False
        Timer2.Enabled = True
    End Sub

    Private Sub TrendCore_TrendMouseDown() Handles TrendCore.TrendMouseDown
        'unhide panel
        SC_Hor.Panel2Collapsed = False
        RefrehAutoHideTimer()
    End Sub

    Private Sub Timer2_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        'autohide panel again after some seconds
        SC_Hor.Panel2Collapsed = True
        Timer2.Enabled = False
    End Sub

    Private Sub ToolStripButton12_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton12.Click
        'toggle timeaxis mode (absolute vs. relative)
        My.Settings.TimeAxisMode_Relative = Not My.Settings.TimeAxisMode_Relative
        My.Settings.Save()
        SetButtonTimeAxisMode()
    End Sub

    Private Sub SetButtonTimeAxisMode()
        'show current timeaxis mode on the button
        If (My.Settings.TimeAxisMode_Relative) Then
            ToolStripButton12.Text = "Δ m:s"
        Else
            ToolStripButton12.Text = "Abs h:m:s"
        End If
    End Sub

End Class
