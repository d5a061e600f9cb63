' Holds the data for one line on a trend chart, loads it from the database and draws it onto a
' Graphics surface. A pen shows either sampled values (trend points) or logged events with
' optional icons. DataRefresh sets the visible time range, reconnects if needed and fills or
' extends the shared point list. Paint, the coordinate conversions and the nearest-point lookups
' all read that list and the time and value ranges that DataRefresh and the Value_Min/Value_Max
' setters leave behind. The loaders and the nearest-point searches assume the list is sorted by
' timestamp, which the ORDER BY clauses in the queries provide.
Imports System.Drawing.Drawing2D
Imports LogServices



Public Class clsTrendPen

    Public Enum tTimingModus As Integer
        RealTime = 1
        Historical = 2
        Recipe_Rec_or_Play = 3
    End Enum

    Public Enum tPenTypes As Integer
        DefaultPen = 1
        EventPen = 2
        WorkOrderNrPen = 3
    End Enum

    Public Class clsTrendPoint
        Public Timestamp As DateTime
        Public ID As Integer = 1
        Public Value As Double
    End Class

    Public Class clsTrendEvent
        Public Timestamp As DateTime
        Public SEQ As Int64
        Public ID As Integer = 1
        Public Parameter As String
        Public Description As String
        Public SignalLevel As Boolean
    End Class

    Public Class clsEventImage
        Public ID As Integer
        Public EventImage As Bitmap
    End Class

    ''' <summary>
    ''' Holds clsTrendPoint items for trend pens and clsTrendEvent items for event pens, in
    ''' timestamp order; a full reload in DataRefresh replaces it with a new list, so a reference
    ''' taken earlier from DataArray keeps the old contents.
    ''' </summary>
    Dim arrDataPoints As New ArrayList

    Private Data_Pen_ID As Integer
    Private Data_Device_ID As Integer
    Private Data_NrOfHours As Double
    Private Data_ValueMin As Double
    Private Data_ValueMax As Double
    Private Data_Timingmodus As tTimingModus

    Private TimeRange_Start As DateTime
    Private TimeRange_End As DateTime

    ''' <summary>
    ''' Time span already held in arrDataPoints; DataRefresh uses it to decide whether it can fetch
    ''' only newer rows instead of reloading the whole range.
    ''' </summary>
    Private BufferStart As DateTime
    Private BufferEnd As DateTime

    ''' <summary>
    ''' Cache for Value_At_TimeStamp so that searches for later times resume at the last found
    ''' index; DataRefresh clears it because trimming shifts the indices.
    ''' </summary>
    Private Prev_SearchTime As DateTime
    Private Prev_FoundIndex As Integer

    Private TS_to_X_Factor As Double
    Private TS_to_X_Offset As Double

    Private Value_to_Y_Factor As Double
    Private Value_to_Y_Offset As Double

    Private CommentFont As New Font("Tahoma", 10, FontStyle.Regular, GraphicsUnit.Pixel)

    ''' <summary>
    ''' Shared, so every pen instance uses the same five-second throttle between reconnect attempts.
    ''' </summary>
    Private Shared NextReconnect As DateTime

    Private DbConnectionIsDown As Boolean

    ''' <summary>
    ''' View length limits in hours: 1/360 h is 10 seconds and 24 is one day; DataRefresh clamps
    ''' Data_NrOfHours to this range.
    ''' </summary>
    Private MinumumViewLength_hr As Double = 1 / 360
    Private MaximumViewLength_hr As Double = 24

    Private EventImages As New ArrayList
    Private EventmarkingLinePenColor As Color = Color.FromArgb(134, 134, 134)
    Private EventmarkingLinePenColor_Xtr_Light As Color = Color.FromArgb(200, 200, 200)

    Public Eng_Ratio As Double = 1
    Public Y_Gain As Double = 1
    Public CommentBrush As New SolidBrush(Color.FromArgb(50, 50, 50))
    Public PenColor As Color = Color.Yellow
    Public PenThickness As Integer = 2
    Public PenDashStyle As DashStyle = Drawing2D.DashStyle.Solid
    Public MyDataSet As clsDataSet 'An object of type Plant.clsDataset
    Public PenType As tPenTypes = tPenTypes.DefaultPen
    Public Eng_Units As String

    Public Property TimingModus() As tTimingModus
        Get
            Return Data_Timingmodus
        End Get
        Set(ByVal value As tTimingModus)
            ' Switching to RealTime drops the buffer so the next DataRefresh reloads the full
            ' range instead of appending to data left from another mode.
            Data_Timingmodus = value
            If Data_Timingmodus = tTimingModus.RealTime Then
                BufferStart = Nothing
                BufferEnd = Nothing
                arrDataPoints.Clear()
            End If
        End Set
    End Property

    Public ReadOnly Property Time_Start() As DateTime
        Get
            Time_Start = TimeRange_Start
        End Get
    End Property

    Public ReadOnly Property Time_End() As DateTime
        Get
            Time_End = TimeRange_End
        End Get
    End Property

    Public ReadOnly Property DataArray() As ArrayList
        Get
            Return arrDataPoints
        End Get
    End Property

    Public Sub New(ByVal nwPenID As Integer, ByVal nwDeviceID As Integer, ByVal nwType As tPenTypes)
        Data_Pen_ID = nwPenID
        Data_Device_ID = nwDeviceID
        PenType = nwType

        ' Setting the property rather than the field also clears the buffer and list through the
        ' setter.
        TimingModus = tTimingModus.RealTime
        Data_NrOfHours = 1 / 60
        Data_ValueMin = 0
        Data_ValueMax = 1

        ' Only default pens read scaling settings and only event pens load icons; a WorkOrderNrPen
        ' keeps the field defaults, such as Eng_Ratio = 1 and Y_Gain = 1.
        Select Case PenType
            Case tPenTypes.DefaultPen
                DbCommand1.CommandText = "SELECT eng_ratio, eng_units, y_gain FROM trenddef WHERE ID= " & Data_Pen_ID.ToString
                Try
                    DbReader1 = DbCommand1.ExecuteReader
                Catch ex As Exception
                    DbReader1.Close()
                    Exit Sub
                End Try
                ' If no trenddef row matches this pen ID, Eng_Ratio and Y_Gain stay at 1 and
                ' Eng_Units stays unset.
                If DbReader1.Read Then
                    Eng_Ratio = DbReader1.GetDouble(0)
                    Eng_Units = DbReader1.GetString(1)
                    Y_Gain = DbReader1.GetDouble(2)
                End If
                DbReader1.Close()
            Case tPenTypes.EventPen
                DbCommand1.CommandText = "SELECT event_id, icon_image FROM eventdef"
                Try
                    DbReader1 = DbCommand1.ExecuteReader
                Catch ex As Exception
                    DbReader1.Close()
                    Exit Sub
                End Try
                Dim EvID As Integer
                Dim EvTemNm As String
                Dim EvImage As Bitmap
                Dim EvImg As clsEventImage
                ' Each eventdef row gives an event ID and an image file path; rows with an empty
                ' path get no icon, and Paint shows those events as text instead.
                While DbReader1.Read
                    EvID = DbReader1.GetInt32(0)
                    EvTemNm = DbReader1.GetString(1)
                    If EvTemNm.Length > 0 Then
                        Try
                            EvImage = New Bitmap(EvTemNm)
                        Catch ex As Exception
                            ' A missing or unreadable icon file leaves that event without an icon.
                            Continue While
                        End Try
                        EvImg = New clsEventImage
                        EvImg.ID = EvID
                        EvImg.EventImage = EvImage
                        EventImages.Add(EvImg)
                    End If
                End While
                DbReader1.Close()
            Case Else
        End Select
    End Sub

    Public Property View_NrHours() As Double
        Get
            Return Data_NrOfHours
        End Get
        Set(ByVal value As Double)
            ' Re-anchors the view on the current end time: DataRefresh with only an end computes
            ' the start as end minus the new length.
            Data_NrOfHours = value
            DataRefresh(Nothing, TimeRange_End, False)
        End Set
    End Property

    Public Property Value_Min() As Double
        Get
            Return Data_ValueMin
        End Get
        Set(ByVal value As Double)
            Data_ValueMin = value
        End Set
    End Property

    Public Property Value_Max() As Double
        Get
            Return Data_ValueMax
        End Get
        Set(ByVal value As Double)
            Data_ValueMax = value
        End Set
    End Property

    Public ReadOnly Property ID() As Integer
        Get
            ID = Data_Pen_ID
        End Get
    End Property

    Public Function TimeStamp_To_X(ByVal TS As DateTime, ByVal ClientWidth As Double, ByVal X_Origin As Double) As Double
        ' Linear map from the visible time range to pixels; for example, with a range of 10:00 to
        ' 11:00, width 600 and origin 50, a timestamp of 10:15 gives 0.25 * 600 + 50 = 200.
        Return ((TS.Subtract(TimeRange_Start).TotalHours) * (ClientWidth / TimeRange_End.Subtract(TimeRange_Start).TotalHours)) + X_Origin
    End Function

    Public Function X_To_ExactTimeStamp(ByVal X_Position As Double, ByVal ClientWidth As Double, ByVal X_Origin As Double) As DateTime
        ' Inverse of TimeStamp_To_X; at X = 200 in the same example it returns 10:00 plus 0.25 h,
        ' which is 10:15.
        Return TimeRange_Start.AddHours((TimeRange_End.Subtract(TimeRange_Start).TotalHours * ((X_Position - X_Origin) / ClientWidth)))
    End Function

    Public Function X_To_DataPointTimeStamp(ByVal X_Position As Double, ByVal ClientWidth As Double, ByVal X_Origin As Double) As DateTime
        Dim NearestPointTS As DateTime
        Dim NearestPointDistSec As Double = Double.MaxValue
        Dim ExactTimeStamp As DateTime
        Dim X_DistanceSec As Double
        Dim i As Integer
        Dim L As Integer

        ' The distances below are measured in hours.
        ExactTimeStamp = X_To_ExactTimeStamp(X_Position, ClientWidth, X_Origin)
        L = arrDataPoints.Count
        ' Event pens are not searched, so for them, and for an empty list, the default DateTime is
        ' returned.
        If (PenType = tPenTypes.DefaultPen) Or (PenType = tPenTypes.WorkOrderNrPen) Then
            For i = 0 To (L - 1)
                With CType(arrDataPoints(i), clsTrendPoint)
                    X_DistanceSec = Math.Abs(.Timestamp.Subtract(ExactTimeStamp).TotalHours)
                    ' The loop ends at the first point farther away, relying on time order.
                    If (X_DistanceSec < NearestPointDistSec) Then
                        NearestPointTS = .Timestamp
                        NearestPointDistSec = X_DistanceSec
                    Else
                        Exit For
                    End If
                End With
            Next
        End If
        Return NearestPointTS
    End Function

    Private Function Value_To_Y(ByVal Value As Double, ByVal ClientHeight As Double, ByVal Y_Origin As Double) As Double
        ' Clamps the value into the Value_Min..Value_Max range first, so out-of-range samples are
        ' drawn on the top or bottom edge instead of outside the area.
        Value = Math.Max(Value, Data_ValueMin)
        Value = Math.Min(Value, Data_ValueMax)
        Dim Ypos As Double = ((Value - Data_ValueMin) * (ClientHeight / (Data_ValueMax - Data_ValueMin)))
        ' Screen Y grows downward, so the offset is subtracted from the height; with min 0, max 1,
        ' height 100 and origin 10, a value of 0.25 gives 100 - 25 + 10 = 85, and a value of 2 is
        ' clamped to 1 and gives 10.
        Ypos = ClientHeight - Ypos + Y_Origin
        Return Ypos
    End Function

    Public Function Value_At_TimeStamp(ByVal TS As DateTime) As Double
        Dim NearestPointDistSec As Double
        Dim NearestPointFound As Boolean
        Dim i As Integer
        Dim StartAtIndex As Integer
        Dim L As Integer
        ' Returned unchanged when the list is empty or the pen is an event pen.
        Dim VAlueFound As Double = -1
        Dim X_DistanceSec As Double

        L = arrDataPoints.Count
        If (PenType = tPenTypes.DefaultPen) Or (PenType = tPenTypes.WorkOrderNrPen) Then
            ' Only a search for a later time than the last one may resume at the cached index; an
            ' earlier or equal time rescans from the start of the list.
            If (Not (Prev_SearchTime = Nothing)) And (TS > Prev_SearchTime) Then
                StartAtIndex = Prev_FoundIndex
            Else
                StartAtIndex = 0
            End If
            For i = StartAtIndex To (L - 1)
                With CType(arrDataPoints(i), clsTrendPoint)
                    X_DistanceSec = Math.Abs(.Timestamp.Subtract(TS).TotalHours)
                    ' The first point examined is always accepted, because NearestPointDistSec
                    ' starts at 0; after that the scan stops as soon as the distance grows,
                    ' relying on time order.
                    If (X_DistanceSec < NearestPointDistSec) Or (NearestPointFound = False) Then
                        VAlueFound = .Value
                        NearestPointDistSec = X_DistanceSec
                        Prev_SearchTime = TS
                        Prev_FoundIndex = i
                        NearestPointFound = True
                    Else
                        Exit For
                    End If
                End With
            Next
        End If

        Return VAlueFound
    End Function

    Public Sub Paint(ByVal g As Graphics, ByVal R As RectangleF, ByVal pShowEventsAsText As Boolean, ByVal pShowEventsAsImage As Boolean)
        Dim signallinepen As New Pen(PenColor, PenThickness)
        Dim commenttextpen As New Pen(PenColor, PenThickness)
        signallinepen.DashStyle = PenDashStyle
        Dim PrevX As Double
        Dim PrevY As Double
        Dim DrawnSegments As Integer
        Dim StrngRct As RectangleF
        Dim DrawnMinY As Integer
        Dim DrawnMaxY As Integer
        Dim SkippedSegments As Integer
        Dim PointCount As Integer
        Dim LastEventTextRct As RectangleF
        Dim MoreMarkerShown As Boolean

        ' Sentinel meaning that no earlier point has been drawn yet, so the gap check is skipped
        ' for the first point.
        Dim Prev_TrendPoint_TS As New DateTime(624511296000000000)

        Dim EvMemo As New Drawing.StringFormat(StringFormatFlags.LineLimit)
        Dim NewSingleLineOfText As String
        Dim NextEvent As Boolean

        ' While DataRefresh cannot reach the database, only a message is drawn, near the centre of
        ' the area, and the pen's data is not drawn.
        If DbConnectionIsDown Then
            StrngRct.X = R.X + (R.Width / 2)
            StrngRct.Y = R.Y + (R.Height / 2)
            StrngRct.Width = 150
            StrngRct.Height = 80

            NewSingleLineOfText = "Database connection lost..."
            g.DrawString(NewSingleLineOfText, CommentFont, CommentBrush, StrngRct, EvMemo)
            signallinepen.Dispose()
            commenttextpen.Dispose()
            EvMemo.Dispose()
            Exit Sub
        End If

        If PenType = tPenTypes.DefaultPen Then
            For Each ptrndt As clsTrendPoint In arrDataPoints
                NextEvent = False
                If Prev_TrendPoint_TS <> New DateTime(624511296000000000) Then
                    ' A gap of more than 8 seconds between consecutive samples breaks the line;
                    ' for example, points at 10:00:00 and 10:00:10 are 10 s apart, so the second
                    ' starts a new segment instead of being joined to the first.
                    If ptrndt.Timestamp.Subtract(Prev_TrendPoint_TS).TotalSeconds > 8 Then
                        NextEvent = True
                    End If
                End If
                If (PointCount = 0) Or (NextEvent = True) Then
                    PrevX = TimeStamp_To_X(ptrndt.Timestamp, R.Width, R.X)
                    PrevY = Value_To_Y(ptrndt.Value * Y_Gain, R.Height, R.Y)
                Else
                    Dim CurX As Double = TimeStamp_To_X(ptrndt.Timestamp, R.Width, R.X)
                    Dim CurY As Double = Value_To_Y(ptrndt.Value * Y_Gain, R.Height, R.Y)
                    ' A segment in the same pixel column whose vertical extent lies inside the
                    ' last drawn one would add nothing visible; PrevX and PrevY are kept in that
                    ' case, so the next drawn segment starts at the last drawn end point.
                    If (CInt(CurX) = CInt(PrevX)) And (CInt(Math.Min(PrevY, CurY)) >= DrawnMinY) And (CInt(Math.Max(PrevY, CurY)) <= DrawnMaxY) Then
                        'Skip to avoid vertical lines.
                        SkippedSegments += 1
                    Else
                        g.DrawLine(signallinepen, CType(PrevX, Single), CType(PrevY, Single), CType(CurX, Single), CType(CurY, Single))
                        DrawnMinY = CInt(Math.Min(PrevY, CurY))
                        DrawnMaxY = CInt(Math.Max(PrevY, CurY))
                        PrevX = CurX
                        PrevY = CurY
                        DrawnSegments += 1
                    End If
                End If
                PointCount += 1
                Prev_TrendPoint_TS = ptrndt.Timestamp
            Next
        End If

        If PenType = tPenTypes.EventPen Then
            For Each Ev As clsTrendEvent In arrDataPoints
                StrngRct.X = TimeStamp_To_X(Ev.Timestamp, R.Width, R.X)
                StrngRct.Y = R.Y
                StrngRct.Width = 150
                StrngRct.Height = 80

                'First, see if there is an image to draw.
                Dim EvImg As Bitmap = Nothing
                ' Icon lookup by event ID, taking the first match in the list loaded by the
                ' constructor.
                For Each img As clsEventImage In EventImages
                    If img.ID = Ev.ID Then
                        EvImg = img.EventImage
                        Exit For
                    End If
                Next

                If IsNothing(EvImg) Then
                    If pShowEventsAsText = True Then
                        ' Text boxes are 150 by 80 pixels at the event's X; an event whose box
                        ' overlaps the last drawn text gets no text of its own.
                        If Not StrngRct.IntersectsWith(LastEventTextRct) Then
                            'Show the icon but no more than one timestamp text in the same area.
                            NewSingleLineOfText = Ev.Timestamp.ToString("T") & vbNewLine & "Seq:" & Ev.SEQ & vbNewLine & "Id:" & Ev.ID & " (" & Ev.Description & ")" & vbNewLine & "Status: " & Ev.SignalLevel
                            g.DrawString(NewSingleLineOfText, CommentFont, CommentBrush, StrngRct, EvMemo)
                            LastEventTextRct = StrngRct
                            MoreMarkerShown = False
                        Else
                            ' The "more" marker is pushed down five lines and drawn once per run
                            ' of overlapping events; drawing a new text block resets the flag.
                            If (MoreMarkerShown = False) Then
                                NewSingleLineOfText = vbNewLine & vbNewLine & vbNewLine & vbNewLine & vbNewLine & My.Resources.Strings.STR_MORE_dotdot
                                g.DrawString(NewSingleLineOfText, CommentFont, CommentBrush, StrngRct, EvMemo)
                                MoreMarkerShown = True
                            End If
                        End If
                    End If
                Else
                    If pShowEventsAsImage = True Then
                        g.DrawImage(EvImg, StrngRct.X, StrngRct.Y, CType(EvImg.Width, Single), CType(EvImg.Height, Single))
                        g.DrawString(Ev.Parameter, CommentFont, CommentBrush, StrngRct.X + 2, StrngRct.Y + EvImg.Height)

                        Dim pen_x1 As Integer = CInt(StrngRct.X)
                        ' The marking line starts 8 pixels above the bottom of the icon and runs
                        ' down to the bottom of the drawing area.
                        Dim pen_y1 As Integer = CInt(StrngRct.Y + EvImg.Height - 8)
                        Dim pen_x2 As Integer = pen_x1
                        Dim pen_y2 As Integer = CInt(R.Height + R.Y)
                        ' Icons taller than 20 pixels get the lighter line colour.
                        If EvImg.Height > 20 Then commenttextpen.Color = EventmarkingLinePenColor_Xtr_Light Else commenttextpen.Color = EventmarkingLinePenColor
                        g.DrawLine(commenttextpen, pen_x1, pen_y1, pen_x2, pen_y2)
                    End If
                End If
            Next
        End If
        signallinepen.Dispose()
        commenttextpen.Dispose()
        EvMemo.Dispose()
    End Sub

    Public Sub DataRefresh(Optional ByVal iStart As Date = Nothing, Optional ByVal iEnd As Date = Nothing, Optional ByVal ForceReRead As Boolean = False)
        Dim QueryStart As New LogServices.clsSortableTime(#1/1/1980#, "")
        Dim QueryEnd As New LogServices.clsSortableTime(#1/1/1980#, "")

        'Check if not connected, then try to reconnect (max once every 5 seconds).
        If Not (DbCommand1.Connection.State = ConnectionState.Open) Then
            DbConnectionIsDown = True
            If Now >= NextReconnect Then
                Try
                    NextReconnect = Now.AddSeconds(5)
                    DbCommand1.Connection.Open()
                    DbConnectionIsDown = False
                Catch ex As Exception
                    Exit Sub
                End Try
            Else
                Exit Sub
            End If
        Else
            DbConnectionIsDown = False
        End If

        ' Only an end is given: the range ends there and keeps the current length. For example,
        ' with a length of 1/60 h and an end of 10:00:00, the start is 09:59:00.
        If (iStart = Nothing) And (iEnd <> Nothing) Then
            TimeRange_End = iEnd
            TimeRange_Start = TimeRange_End.AddHours(-Data_NrOfHours)
        ElseIf (iStart <> Nothing) And (iEnd = Nothing) Then
            TimeRange_Start = iStart
            TimeRange_End = TimeRange_Start.AddHours(Data_NrOfHours)
        ElseIf (iStart <> Nothing) And (iEnd <> Nothing) Then
            TimeRange_Start = iStart
            TimeRange_End = iEnd
            Data_NrOfHours = iEnd.Subtract(iStart).TotalHours
        Else
            'Do nothing
        End If

        ' Clamping keeps the end fixed and moves the start; for example, a 5-second request
        ' becomes 10 seconds ending at the same time.
        If Data_NrOfHours < MinumumViewLength_hr Then
            Data_NrOfHours = MinumumViewLength_hr
            TimeRange_Start = TimeRange_End.Subtract(TimeSpan.FromHours(Data_NrOfHours))
        ElseIf Data_NrOfHours > MaximumViewLength_hr Then
            Data_NrOfHours = MaximumViewLength_hr
            TimeRange_Start = TimeRange_End.Subtract(TimeSpan.FromHours(Data_NrOfHours))
        Else
            'Do nothing
        End If

        QueryEnd.DT = TimeRange_End
        ' Incremental fetch: in RealTime or Recipe mode, with a filled buffer whose start is not
        ' after the new start and no forced reread, only rows newer than BufferEnd are requested.
        ' Any other case, Historical mode included, discards the list and loads the whole range.
        If (arrDataPoints.Count > 0) And ((Data_Timingmodus = tTimingModus.RealTime) Or (Data_Timingmodus = tTimingModus.Recipe_Rec_or_Play)) _
                And (TimeRange_Start >= BufferStart) And (Not (BufferStart = Nothing)) And (Not (BufferEnd = Nothing)) _
                And (ForceReRead = False) Then
            ' The queries use a strict ">" on the start, so the row at BufferEnd, already in the
            ' list, is not fetched again.
            QueryStart.DT = BufferEnd
        Else
            arrDataPoints = New ArrayList
            QueryStart.DT = TimeRange_Start
        End If

        If Data_Timingmodus = tTimingModus.Historical Then
            ' The wait cursor is reset at the end of the method and on each query failure that
            ' returns.
            Cursor.Current = Cursors.WaitCursor
        End If

        Dim DataPointsBeforeStart As Integer
        If PenType = tPenTypes.EventPen Then
            'Event pens
            DbCommand1.CommandText = "SELECT t1.event_id,t1.event_param,t1.event_timestamp,t1.signal_level,t2.event_desc,t1.event_seq,t1.device_id " _
                                     & "FROM eventlog AS t1, eventdef AS t2 WHERE t1.event_id = t2.event_id " _
                                     & "AND t1.device_id = " & Data_Device_ID.ToString & " AND t1.event_timestamp > " & QueryStart.ToString & " AND t1.event_timestamp <= " & QueryEnd.ToString _
                                     & " ORDER BY t1.event_timestamp"
            Try
                DbReader1 = DbCommand1.ExecuteReader
            Catch ex As Exception
                DbReader1.Close()
                Cursor.Current = Cursors.Default
                Exit Sub
            End Try
            While DbReader1.Read
                Dim NewEvent As New clsTrendEvent
                NewEvent.ID = DbReader1.GetInt32(0)
                If DbReader1.IsDBNull(1) = False Then NewEvent.Parameter = DbReader1.GetString(1)
                ' The event time column is read as a 64-bit integer and turned into a DateTime
                ' through clsSortableTime.
                NewEvent.Timestamp = New LogServices.clsSortableTime(#1/1/1980#, CStr(DbReader1.GetInt64(2))).DT
                NewEvent.SignalLevel = CBool(DbReader1.GetInt32(3))
                NewEvent.Description = DbReader1.GetString(4)
                NewEvent.SEQ = DbReader1.GetInt32(5)
                arrDataPoints.Add(NewEvent)
            End While
            DbReader1.Close()

            'Delete data points that have a timstamp older than
            'starttime (stored value is newer/later than timestamp start time)
            For Each anEvent As clsTrendEvent In arrDataPoints
                If TimeRange_Start.Subtract(anEvent.Timestamp).TotalHours > 0 Then
                    DataPointsBeforeStart += 1
                Else
                    Exit For
                End If
            Next
        Else
            'Trend pens
            If UseSingleQueryAlgorithm Then
                ' Points from the data set are scaled by Eng_Ratio in place before they are
                ' appended, so the list holds values in engineering units, as on the direct query
                ' path.
                Dim PenPoints As ArrayList = MyDataSet.AquireData(Data_Pen_ID, Data_Device_ID, QueryStart, QueryEnd)
                If PenPoints.Count > 0 Then
                    For Each Tp As clsTrendPoint In PenPoints
                        Tp.Value = Tp.Value * Eng_Ratio
                        arrDataPoints.Add(Tp)
                    Next
                End If
            Else
                DbCommand1.CommandText = "SELECT time,ID,value FROM trenddata WHERE " _
                                         & "ID= " & Data_Pen_ID.ToString _
                                         & " AND DEVICE_ID= " & Data_Device_ID.ToString _
                                         & " AND time > " & QueryStart.ToString _
                                         & " AND time <= " & QueryEnd.ToString _
                                         & " ORDER BY time"
                Try
                    DbReader1 = DbCommand1.ExecuteReader
                Catch ex As Exception
                    DbReader1.Close()
                    Cursor.Current = Cursors.Default
                    Exit Sub
                End Try
                While DbReader1.Read
                    Dim NewPoint As New clsTrendPoint
                    NewPoint.Timestamp = New LogServices.clsSortableTime(#1/1/1980#, DbReader1.GetString(0)).DT
                    NewPoint.ID = CInt(DbReader1.GetString(1))
                    ' The stored value is multiplied by Eng_Ratio here; Paint applies Y_Gain only
                    ' when drawing, so the stored value does not include it.
                    NewPoint.Value = DbReader1.GetFloat(2) * Eng_Ratio
                    arrDataPoints.Add(NewPoint)
                End While
                DbReader1.Close()
            End If

            'Delete data points that have a timstamp older than
            'starttime (stored value is newer/later than timestamp start time)
            For Each aPoint As clsTrendPoint In arrDataPoints
                If TimeRange_Start.Subtract(aPoint.Timestamp).TotalHours > 0 Then
                    DataPointsBeforeStart += 1
                Else
                    Exit For
                End If
            Next
        End If

        ' All points before the start are removed in one call, after the count, because the list
        ' cannot change while For Each is looping over it.
        If DataPointsBeforeStart > 0 Then arrDataPoints.RemoveRange(0, DataPointsBeforeStart)

        ' BufferEnd moves to the newest timestamp held; with no data it keeps its old value, and
        ' after a full reload it is never set, so the next call loads the whole range again.
        If arrDataPoints.Count > 0 Then
            Select Case PenType
                Case tPenTypes.EventPen
                    BufferEnd = CType(arrDataPoints(arrDataPoints.Count - 1), clsTrendEvent).Timestamp
                Case Else
                    BufferEnd = CType(arrDataPoints(arrDataPoints.Count - 1), clsTrendPoint).Timestamp
            End Select
        End If
        ' BufferStart always follows the view start, so a later view starting earlier than this
        ' fails the incremental test and reloads everything.
        BufferStart = TimeRange_Start
        ' Resetting the search cache makes the next Value_At_TimeStamp scan from index 0, since
        ' trimming and reloading change the indices.
        Prev_SearchTime = Nothing
        Cursor.Current = Cursors.Default
    End Sub

End Class
