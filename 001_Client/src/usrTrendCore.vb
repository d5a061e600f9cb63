Public Class usrTrendCore

#Region " Variable declarations "
 'Graphic areas
 Private Margin_L As Int32 = 0                '> Left margin of the trend
 Private Margin_R As Int32 = 0                '> Right margin of the trend
 Private Margin_T As Int32 = 0                '> Top margin of the trend
 Private Margin_B As Int32 = 0                '> Bottom margin of the trend

 Private MAR_LEFT As Int32 = 40
 Private MAR_TOP As Int32 = 40
 Private MAR_BOT As Int32 = 30
 Private MAR_RIGHT As Int32 = 50

 'Trendcursor
 Private M_TrendCursor_On As Boolean = False           '> True is trend cursor must be drawn
 Private M_TrendCursor_Time As DateTime                '> Time corresponding with the trendcursor
 Private M_TrendCursor_Comment As String               '> Trendcursor customer comment that could be drawn next to the trendcursor
 Private M_TrendCursor_Y_Pos As Int32 = 110            '> Y position for the trendcursor comment text
 Private M_FuturePredictionPerc As Single = 0.0F       '> Part of the view span that will be left as open space to predict the future.

 'Trend time
 Private M_TimeAxisOffset As DateTime = Nothing        '> (In historical mode) The trend can start at a specific time
 Private M_ShowRelativeTimeAxis As Boolean = False

 Private DefaultPenDataSet As New clsDataSet
 Private RecipePenDataSet As New clsDataSet

 Private Comment_Timestamp As New LogServices.clsSortableTime(#1/1/1950#, "")
 Private Comment_Y_Pos As Single '< Y-position where the comment should be drawn, single because of the devicecontext
 '        ------> must be absolute because the devicecontext is measured in single

 Private TrendCursor_X_Pos As Single '< The X-position of the trendcursor.

 Private ClientArea As RectangleF
 Private TrendBackgroundBitmap As Bitmap

 Public CurrentTrendBackgroundColor As Color = Color.White
 Private HistoricalModeActive As Boolean
 Private HistoricalBackgroundColor As Color = GlobalsCommon.ApplicationBaseColor
 Private PlaybackBackgroundColor As Color = GlobalsCommon.ApplicationBaseColor
 Private RealtimeBackgroundColor As Color = GlobalsCommon.ApplicationBaseColor

 ''' <summary>
 ''' Shared, so a change applies to every instance.
 ''' </summary>
 Public Shared GridLinePenColor As Color = Color.FromArgb(235, 235, 235)
 Public Shared AxisLinePenColor As Color = Color.FromArgb(164, 164, 164)
 Public Shared AxisTextPenColor As Color = Color.FromArgb(80, 80, 80)
#End Region

#Region " Trend pens "
 Public AxisPen As Pen = Nothing
 Public TickPen As Pen = Nothing
 Public GridPen As Pen = Nothing

 Public Y_NrOfTicks As Int32 = 5    '< Number of Y grid lines
 Public X_NrOfTicks As Int32 = 5    '< Number of X grid lines
 Public Y_Eng_Units As String = ""  '< Engineering units of the Y values

 Public TrendTitle As String                '< Titel of the trend
 Public LabelFont As New Font("Tahoma", 10.0F, FontStyle.Regular, GraphicsUnit.Pixel)    '< Font for the axis
 Public TitleFont As New Font("Arial", 12.0F, FontStyle.Regular, GraphicsUnit.Pixel)    '< Font for the titel
 Public LabelBrush As New SolidBrush(Color.White)

 ' Definition of the trendcursor object
 Public TrendCursorBrush As New SolidBrush(Color.Gold)
 Public TrendPens As New ArrayList              '< List of trend pens
#End Region

#Region " Trend mouse handlinsg "
 Private DragStart As Boolean
 Private DragBusy As Boolean
 Private SelectDate1 As Date
 Private SelectDate2 As Date
 Private SelectionArea As New Rectangle
 Private SelectionArea_X As Int32
#End Region

#Region " Smart pan "
 Private SmartPanDate1 As System.DateTime
 Private SmartPanDate2 As System.DateTime
 Private SmartPanStart As Boolean
 Private SmartPanBusy As Boolean
#End Region

#Region " Events "
 Public Delegate Sub AreaPanEventHandler(ByVal NewEndTime As DateTime)
 Public Event AreaPan As AreaPanEventHandler

 Public Delegate Sub AreaZoomEventHandler(ByVal ZoomStart As DateTime, ByVal ZoomEnd As DateTime)
 Public Event AreaZoom As AreaZoomEventHandler

 Public Delegate Sub TrendCursorPositionChangedEventHandler()
 Public Event TrendCursorPositionChanged As TrendCursorPositionChangedEventHandler

 Public Delegate Sub TrendMouseDownEventHandler()
 Public Event TrendMouseDown As TrendMouseDownEventHandler

 Public Delegate Sub TimingModusChangedEventHandler()
 Public Event TimingModusChanged As TimingModusChangedEventHandler
#End Region

#Region " Pen administration "
 Public Sub AddPen(ByVal pen As clsTrendPen)
  ' Pen IDs 14, 16 and 17 register in RecipePenDataSet. RemovePen must use the same ID list, or
  ' the pen is unregistered from the wrong set.
  Select Case pen.ID
   Case 14, 16, 17
    pen.MyDataSet = RecipePenDataSet.RegisterTrendpen(pen.ID)
   Case Else
    pen.MyDataSet = DefaultPenDataSet.RegisterTrendpen(pen.ID)
  End Select

  ' A new pen copies the scale and time window of the first pen, because axes, grid and mouse
  ' conversions all read TrendPens(0).
  If (TrendPens.Count > 0) Then
   pen.Value_Min = DirectCast(TrendPens(0), clsTrendPen).Value_Min
   pen.Value_Max = DirectCast(TrendPens(0), clsTrendPen).Value_Max
   pen.DataRefresh(DirectCast(TrendPens(0), clsTrendPen).Time_Start, DirectCast(TrendPens(0), clsTrendPen).Time_End, False)
  Else
   pen.DataRefresh(Nothing, Now, False)
  End If

  TrendPens.Add(pen)
 End Sub

 Public Sub RemovePen(ByVal PenId As Int32)
  Select Case PenId
   Case 14, 16, 17
    RecipePenDataSet.UnregisterTrendpen(PenId)
   Case Else
    DefaultPenDataSet.UnregisterTrendpen(PenId)
  End Select

  ' Only the first pen with this ID is removed; Exit Sub also stops the loop before RemoveAt
  ' shifts the indices.
  For i As Int32 = 0 To TrendPens.Count - 1
   If (DirectCast(TrendPens(i), clsTrendPen).ID = PenId) Then
    TrendPens.RemoveAt(i)
    Exit Sub
   End If
  Next
 End Sub
#End Region

#Region " Properties "
 Public ReadOnly Property NrOfHours() As Single
  Get
   ' Returns -1 when no pens are present.
   If (TrendPens.Count > 0) Then
    Return DirectCast(TrendPens.Item(0), clsTrendPen).View_NrHours
   Else
    Return -1
   End If
  End Get

 End Property

 Public Property TrendCursor_Comment() As String
  Get
   Return M_TrendCursor_Comment
  End Get
  Set(ByVal Value As String)
   M_TrendCursor_Comment = Value
  End Set
 End Property

 Public Property FuturePredictionPerc() As Single
  Get
   Return M_FuturePredictionPerc
  End Get
  Set(ByVal Value As Single)
   M_FuturePredictionPerc = Value

   ' The background is rebuilt because the axes depend on this value.
   SetupTrendBackground()
  End Set
 End Property

 ''' <summary>
 ''' Get or set the current state of the trendcursor (i.e. on our off).
 ''' </summary>
 Public Property TrendCursor_On() As Boolean
  Get
   Return M_TrendCursor_On
  End Get
  Set(ByVal Value As Boolean)
   M_TrendCursor_On = Value
  End Set
 End Property

 ''' <summary>
 ''' Get or set the timestamp corrersponding with the trendcursor position.
 ''' </summary>
 Public Property TrendCursor_Time() As DateTime
  Get
   Return M_TrendCursor_Time
  End Get
  Set(ByVal Value As DateTime)
   ' The setter only moves the cursor's X position; the getter keeps returning the time last
   ' derived in Trend_DataRefresh. With no pens it does nothing.
   If (TrendPens.Count > 0) Then
    TrendCursor_X_Pos = DirectCast(TrendPens.Item(0), clsTrendPen).TimeStamp_To_X(Value, PB1.Width - (MAR_LEFT + MAR_RIGHT), MAR_LEFT)
   End If
  End Set
 End Property

 Public Property TimingModus() As clsTrendPen.tTimingModus
  Get
   ' Defaults to Historical with no pens; the setter then does nothing and raises no event.
   Dim RetVal As clsTrendPen.tTimingModus = clsTrendPen.tTimingModus.Historical

   If (Not IsNothing(TrendPens)) Then
    If (TrendPens.Count > 0) Then
     RetVal = DirectCast(TrendPens.Item(0), clsTrendPen).TimingModus
    End If
   End If

   Return RetVal
  End Get
  Set(ByVal Value As clsTrendPen.tTimingModus)
   If (Not IsNothing(TrendPens)) Then
    If (TrendPens.Count > 0) Then
     For Each P As clsTrendPen In TrendPens
      P.TimingModus = Value
     Next

     SetupTrendBackground()
     PB1.Refresh()

     RaiseEvent TimingModusChanged()
    End If
   End If
  End Set
 End Property

 Public Property TimeAxisOffset() As DateTime
  Get
   Return M_TimeAxisOffset
  End Get
  Set(ByVal Value As DateTime)
   M_TimeAxisOffset = Value
   ' #12:00:00 AM# equals the default DateTime, so assigning Nothing switches the relative axis
   ' off.
   M_ShowRelativeTimeAxis = (Value <> #12:00:00 AM#)
  End Set
 End Property
#End Region


 Public ShowEventsAsText As Boolean = False
 Public ShowEventsAsImage As Boolean = True

 Public RecipePlayback_StartTime As DateTime
 Public RecipePlayback_TotalDuration As TimeSpan

 Private Sub usrTrendCore_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
  PB1.Left = Margin_L
  PB1.Top = Margin_T
  PB1.Width = (Me.Width - (Margin_L + Margin_R))
  PB1.Height = (Me.Height - Margin_T - Margin_B)

  ' Plot area inside PB1 after the fixed margins. Example: the default 248x192 control gives a
  ' 158x122 area at (40,40).
  ClientArea.X = MAR_LEFT
  ClientArea.Y = MAR_TOP
  ClientArea.Width = PB1.Width - MAR_LEFT - MAR_RIGHT
  ClientArea.Height = PB1.Height - MAR_TOP - MAR_BOT

  ' Before AxisPen is set the background is not built and painting is skipped.
  If (Not IsNothing(AxisPen)) Then
   SetupTrendBackground()
  End If
 End Sub 'Resize

#Region " Trend drawing procedures "
 Public Sub Trend_DataRefresh()
  If (TrendPens.Count > 0) Then
   Dim Time_End As DateTime = Now
   ' End of the view is pushed past Now to leave open space. Example: View_NrHours 2 with 0.25
   ' puts the end 30 minutes after Now.
   Dim FuturePrediction_End As DateTime = Time_End.AddHours(DirectCast(TrendPens(0), clsTrendPen).View_NrHours * M_FuturePredictionPerc)

   Dim CurrentTimingModus As clsTrendPen.tTimingModus = DirectCast(TrendPens(0), clsTrendPen).TimingModus
   ' Historical mode is not refreshed here, so its window stays where pan or zoom left it.
   Select Case CurrentTimingModus
    Case clsTrendPen.tTimingModus.Realtime
     For Each Pen As clsTrendPen In TrendPens
      Pen.DataRefresh(Nothing, FuturePrediction_End, False)
     Next

    Case clsTrendPen.tTimingModus.Recipe_Rec_or_Play
     For Each Pen As clsTrendPen In TrendPens
      ' Only the pen with ID -1 gets True as the third argument.
      If (Pen.ID = -1) Then
       Pen.DataRefresh(RecipePlayback_StartTime, RecipePlayback_StartTime.Add(RecipePlayback_TotalDuration), True)
      Else
       Pen.DataRefresh(RecipePlayback_StartTime, RecipePlayback_StartTime.Add(RecipePlayback_TotalDuration), False)
      End If
     Next
   End Select

   ' The cursor keeps its pixel position, so its time is re-derived after each refresh; in
   ' realtime mode the time moves while the line stays put. This is also the only place the
   ' TrendCursor_Time getter's value is updated.
   M_TrendCursor_Time = DirectCast(TrendPens(0), clsTrendPen).X_To_ExactTimeStamp(TrendCursor_X_Pos, PB1.Width - (MAR_LEFT + MAR_RIGHT), MAR_LEFT)
  End If

 End Sub

 Private Sub CleanUp_RecipeDatapoints_From_History()
  Dim Realtime_End As Date = Now
  Dim RemoveList As ArrayList

  For Each Pen As clsTrendPen In TrendPens
   If (Pen.PenType = clsTrendPen.tPenTypes.DefaultPen) Then
    ' Points are collected first and removed afterwards, so the collection is not changed while it
    ' is enumerated.
    RemoveList = New ArrayList
    For Each DP As clsTrendPen.clsTrendPoint In Pen.DataArray
     Select Case DP.ID
      Case 14, 16, 17
       If (DP.Timestamp < Realtime_End) Then
        RemoveList.Add(DP)
       End If
     End Select
    Next
    For Each DP As clsTrendPen.clsTrendPoint In RemoveList
     Pen.DataArray.Remove(DP)
    Next DP
   End If
  Next Pen
 End Sub

 Public Sub Trend_Redraw()
  PB1.Refresh()
 End Sub

 Private Sub PB1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PB1.Paint
  ' Nothing is drawn until AxisPen is assigned.
  If (IsNothing(AxisPen)) Then Exit Sub

  ' The selection is filled first so the grid, pens and cursor are drawn over it.
  If (DragBusy = True) Then
   Dim SelectionAreaBrush As New SolidBrush(Color.Silver)
   e.Graphics.FillRectangle(SelectionAreaBrush, SelectionArea)
   SelectionAreaBrush.Dispose()
  End If

  Draw_X_Grid_Relative(e.Graphics, ClientArea)

  ' When disabled only grid and cursor are shown, not pen data.
  If (Me.Enabled) Then
   'Graphics rendering mode (anti aliasing)
   If (GlobalsCommon.Anti_Alias) Then
    e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
   Else
    e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.Default
   End If

   'Draw the relevant pens
   For Each p As clsTrendPen In TrendPens
    p.Paint(e.Graphics, ClientArea, ShowEventsAsText, ShowEventsAsImage)
   Next
  End If

  ' Resets smoothing so the cursor line is drawn without anti-aliasing.
  e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.Default

  DrawTrendCursor(e.Graphics, ClientArea)
 End Sub

 Public Sub SetupTrendBackground()
  HistoricalModeActive = False
  If (TrendPens.Count > 0) Then
   ' Mode and background colour are taken from the first pen only.
   If (DirectCast(TrendPens(0), clsTrendPen).TimingModus = clsTrendPen.tTimingModus.Historical) Then
    HistoricalModeActive = True
   End If
  End If

  '*******************************************************************************************
  'Create a new bitmap every time the background needs to be redrawn.
  '*******************************************************************************************
  Dim OldBitmap As Bitmap = TrendBackgroundBitmap
  TrendBackgroundBitmap = New Bitmap(PB1.Width, PB1.Height)
  PB1.BackgroundImage = TrendBackgroundBitmap
  If OldBitmap IsNot Nothing Then OldBitmap.Dispose()

  'Use the Import setting to set the background color
  Select Case TimingModus
   Case clsTrendPen.tTimingModus.Realtime
    CurrentTrendBackgroundColor = RealtimeBackgroundColor

   Case clsTrendPen.tTimingModus.Recipe_Rec_or_Play
    CurrentTrendBackgroundColor = PlaybackBackgroundColor

   Case Else '.Historical, 
    CurrentTrendBackgroundColor = HistoricalBackgroundColor
  End Select

  Dim g As Graphics = Graphics.FromImage(PB1.BackgroundImage)

  Dim s As New SolidBrush(CurrentTrendBackgroundColor)


  'Fill the background
  g.FillRectangle(s, PB1.ClientRectangle)

  'Draw the X and Y axis
  DrawStaticAxis(g, ClientArea)
  s.Dispose()
  g.Dispose()

  '*************************************************************************
  ' END of automatic background drawing
  '*************************************************************************
 End Sub

 Public Sub DrawStaticAxis(ByVal g As Graphics, ByVal ClientArea As RectangleF)
  Dim TextRect As RectangleF
  Dim ChartArea As RectangleF = ClientArea
  Dim Label_Value As Single
  Dim StrValue As String

  If ((TrendPens.Count > 0) And (Not IsNothing(AxisPen))) Then
   ' All labels use the first pen's Value_Min and Value_Max; other pens' ranges are not shown.
   Dim p As clsTrendPen = TrendPens(0)  ' Use the first pen, all other pens should be the same ????
   Dim StringFormat As New StringFormat
   ' Textrect size:
   TextRect.Width = 75
   TextRect.Height = 30

   'Es geht um die Achsen, ison ist das so
   g.DrawLine(AxisPen, ChartArea.X, ChartArea.Y, ChartArea.X, ChartArea.Height + ChartArea.Y)                    ' Vertikale Y (Signal Achse links)

   'Signal X (Kanten) -Achse unten
   Dim start_y As Single
   Dim start_x As Single
   Dim value As Single
   Dim LabelText As String

   For i As Int32 = 0 To Y_NrOfTicks - 1
    ' Y_NrOfTicks must be at least 2, since spacing divides by Y_NrOfTicks - 1. Tick 0 is at the
    ' bottom. Example: height 122 with 5 ticks gives 30.5 px steps; Value_Min 0 and Value_Max 100
    ' give labels 0, 25, 50, 75, 100.
    start_y = ChartArea.Height - (i * (ChartArea.Height / (Y_NrOfTicks - 1))) + ChartArea.Y
    start_x = ChartArea.X

    g.DrawLine(GridPen, start_x, start_y, start_x + ChartArea.Width, start_y)

    TextRect.X = start_x - 30
    TextRect.Y = start_y - (LabelFont.Height / 2)

    value = (i * ((p.Value_Max - p.Value_Min) / (Y_NrOfTicks - 1)) + p.Value_Min)

    LabelText = GlobalsCommon.Value_C_or_F(value, False, False)

    StringFormat.FormatFlags = StringFormatFlags.LineLimit Or StringFormatFlags.NoClip
    g.DrawString(LabelText, LabelFont, LabelBrush, TextRect, StringFormat)
   Next 'i

   'Volgende zijde:   X-as (kanten) -Achse oben
   g.DrawLine(AxisPen, ChartArea.X + ChartArea.Width, ChartArea.Y, ChartArea.X + ChartArea.Width, ChartArea.Height + ChartArea.Y)    ' Vertikale Y (Signal Achse rechts)

   If (True) Then
    For i As Int32 = 0 To Y_NrOfTicks - 1
     start_y = ChartArea.Height - (i * (ChartArea.Height / (Y_NrOfTicks - 1))) + ChartArea.Y
     start_x = ChartArea.X + ChartArea.Width
     TextRect.X = start_x + 10
     TextRect.Y = start_y - (LabelFont.Height / 2)
     Label_Value = (i * ((p.Value_Max - p.Value_Min) / (Y_NrOfTicks - 1)) + p.Value_Min)

     StrValue = GlobalsCommon.Value_C_or_F(Label_Value, False, False)

     StringFormat.FormatFlags = StringFormatFlags.LineLimit Or StringFormatFlags.NoClip
     g.DrawString(StrValue, LabelFont, LabelBrush, TextRect, StringFormat)
    Next 'i
   End If

   g.DrawLine(AxisPen, ChartArea.X, ChartArea.Height + ChartArea.Y, ChartArea.Width + ChartArea.X, ChartArea.Height + ChartArea.Y) ' Horizontale X en Y (Tijd as)


   TextRect.X = ChartArea.X - 35
   TextRect.Y = ChartArea.Y - 35
   TextRect.Width = 100
   TextRect.Height = 50
   g.DrawString(GlobalsCommon.Units_C_or_F(), LabelFont, LabelBrush, TextRect, StringFormat)

   ' Moves the second units label from 35 px left of the chart to 25 px right of its right edge.
   TextRect.X = TextRect.X + (ChartArea.Width + 60)
   g.DrawString(GlobalsCommon.Units_C_or_F(), LabelFont, LabelBrush, TextRect, StringFormat)


   Dim TitleAdd As String = ""
   ' Draw Trend titel
   Select Case TimingModus
    Case clsTrendPen.tTimingModus.Historical
     TitleAdd = " (Historical)"


    Case clsTrendPen.tTimingModus.Realtime
     TitleAdd = " (Realtime)"


    Case clsTrendPen.tTimingModus.Recipe_Rec_or_Play
     TitleAdd = " (Recipe playback/recording)"
   End Select
   Dim SizeF As SizeF = g.MeasureString(TrendTitle & TitleAdd, TitleFont)
   ' Centres the title over the chart area using its measured width.
   TextRect.X = (ChartArea.Width / 2) - (SizeF.Width / 2) + ChartArea.X
   TextRect.Y = ChartArea.Y - 35
   TextRect.Width = SizeF.Width
   TextRect.Height = SizeF.Height

   g.DrawString(TrendTitle & TitleAdd, TitleFont, LabelBrush, TextRect, StringFormat)

  End If

 End Sub

 ''' <summary>
 ''' Draw the X axis for a automatically scaled trend
 ''' </summary>
 ''' <param name="g">Graphics area</param>
 ''' <param name="ClientArea">Clientarea</param>
 ''' <remarks></remarks>
 Public Sub Draw_X_Grid(ByVal g As Graphics, ByVal ClientArea As RectangleF)
  Dim TextRect As RectangleF
  Dim ChartArea As RectangleF = ClientArea

  If ((TrendPens.Count > 0) And (Not IsNothing(AxisPen))) Then

   Dim EndHour_P As Single
   Dim StringFormat As StringFormat

   Dim p As clsTrendPen = DirectCast(TrendPens(0), clsTrendPen)
   If (TimingModus = clsTrendPen.tTimingModus.Recipe_Rec_or_Play) Then
    EndHour_P = p.View_NrHours * 60                ' hours naar minuten
    StringFormat = New StringFormat
    ' Textrect size:
    TextRect.Width = 75
    TextRect.Height = 30

    ' With a view of one minute or less no grid is drawn, which also avoids dividing by zero.
    If (EndHour_P > 1) Then                             ' To prevent a divide by zero
     ' One vertical line per minute. Example: 0.5 h is 30 minutes, so the spacing is width / 30.
     Dim s_x As Single = ChartArea.Width / EndHour_P                                                                                  ' afstand tussen de verticale lijnen

     Dim start_x As Single = ChartArea.X + s_x
     Dim start_y As Single = ChartArea.Y + ChartArea.Height
     Dim i As Int32 = 0
     Do While (i < EndHour_P)

      g.DrawLine(GridPen, start_x, start_y, start_x, start_y - ChartArea.Height)

      TextRect.X = start_x - 5
      TextRect.Y = start_y + 10

      Dim LabelText As String = i.ToString

      StringFormat.FormatFlags = StringFormatFlags.LineLimit
      g.DrawString(LabelText, LabelFont, LabelBrush, TextRect, StringFormat)
      start_x = start_x + s_x
      i += 1
     Loop
    End If

   Else                                                ' De Historical of realtime situatie (normale situatie)
    Dim stampje As Date = p.Time_End
    ' Seconds are dropped so lines fall on whole minutes, stepping back from Time_End until
    ' Time_Start.
    stampje = stampje.Subtract(TimeSpan.FromSeconds(stampje.Second))

    Dim StartX As Single
    Dim StartY As Single

    Do While stampje > p.Time_Start
     StartX = p.TimeStamp_To_X(stampje, ChartArea.Width, ChartArea.X)
     StartY = ChartArea.Y + ChartArea.Height

     g.DrawLine(GridPen, StartX, StartY, StartX, StartY - ChartArea.Height)
     stampje = stampje.AddMinutes(-1)
    Loop
   End If
  End If
 End Sub

 ''' <summary>
 ''' Draw the X axis for a automatically scaled trend
 ''' </summary>
 ''' <param name="g">Graphics area</param>
 ''' <param name="ClientArea">Clientarea</param>
 ''' <remarks></remarks>
 Public Sub Draw_X_Grid_Relative(ByVal g As Graphics, ByVal ClientArea As RectangleF)
  ' The X axis will show a grid line for every minute
  Dim TextRect As RectangleF
  Dim ChartArea As RectangleF = ClientArea

  If ((TrendPens.Count > 0) And (Not IsNothing(AxisPen))) Then

   Dim p As clsTrendPen = DirectCast(TrendPens(0), clsTrendPen)
   Dim HourOffset As Single = 0
   Dim EndHour_P As Single

   EndHour_P = p.View_NrHours * 60
   Dim StringFormat As New StringFormat
   Dim AxisTimeOffset As System.TimeSpan = M_TimeAxisOffset.Subtract(p.Time_Start)
   Dim LastEndpos_X As Int32 = -1
   Dim TextHour As Date
   Dim TextHour_Offset As Int32

   ' Textrect size:
   TextRect.Width = 75
   TextRect.Height = 30

   'Determine the timestamp used for the first label
   If (M_ShowRelativeTimeAxis) Then
    ' In relative mode labels count from a fixed 1970 reference shifted by the offset, not from
    ' wall-clock time.
    TextHour = #1/1/1970#.Subtract(AxisTimeOffset)
   Else
    TextHour = p.Time_Start
   End If

   ' The first grid line sits on the next whole minute after the start. Example: second 20 in a 1
   ' h view 600 px wide gives (60-20)/3600*600 = 6.7 px.
   HourOffset = (60 - TextHour.Second) / (p.View_NrHours * 3600) * ChartArea.Width

   ' The whole minutes of the offset, hours included; a negative offset starts one higher.
   TextHour_Offset = 0 - Fix(AxisTimeOffset.TotalMinutes)
   If (AxisTimeOffset.TotalMinutes < 0) Then
    TextHour_Offset += 1
   End If


   'EndHour_P is the absolute difference between newest a oldest datapoint expressed in minutes.
   If (EndHour_P > 1) Then                             ' To prevent a divide by zero
    Dim s_x As Single = (ChartArea.Width / EndHour_P)                                                                                  ' 1 minutes verticale lijnen

    Dim start_x As Single = ChartArea.X + HourOffset
    Dim start_y As Single = ChartArea.Y + ChartArea.Height
    Dim TextAtStartpoint As String
    Dim i As Int32 = 0
    Do While (i < EndHour_P)

     g.DrawLine(GridPen, start_x, start_y, start_x, start_y - ChartArea.Height)

     TextRect.Y = start_y + 10
     If (M_ShowRelativeTimeAxis) Then
      TextRect.X = start_x - 5

      TextAtStartpoint = TextHour_Offset.ToString

     Else
      TextRect.X = start_x - 15

      ' The i+1 matches the first line being one whole minute after the start.
      TextAtStartpoint = TextHour.AddMinutes(i + 1).ToString("HH:mm")
     End If

     StringFormat.FormatFlags = StringFormatFlags.LineLimit
     Dim SizeF As SizeF = g.MeasureString(TextAtStartpoint, LabelFont)
     Dim TextWidth As Single = SizeF.Width

     ' A label is skipped when it would overlap the previous one. LastEndpos_X is Int32, so its
     ' end position is truncated.
     If (TextRect.X > LastEndpos_X) Then
      g.DrawString(TextAtStartpoint, LabelFont, LabelBrush, TextRect, StringFormat)
      LastEndpos_X = TextRect.X + TextWidth
     End If

     start_x = start_x + s_x
     i += 1
     TextHour_Offset += 1
    Loop
   End If
  End If
 End Sub

#Region " Draw time indications "
 Public Sub DrawTimeBase(ByVal g As Graphics, ByVal ClientArea As RectangleF)
  ' Toon de tijdbasis in de Footer, dit betekent Mar_Bot schalen voor de tijdbasis

  Dim TextRect As RectangleF

  'Bepaal hoeveel dagen er visueel worden verschillend 
  If (TrendPens.Count > 0) Then
   Dim ChartArea As RectangleF = ClientArea
   Dim p As clsTrendPen = TrendPens(0)
   Dim StringFormat As New StringFormat

   TextRect.Width = 75
   TextRect.Height = 30

   If (TimingModus = clsTrendPen.tTimingModus.Recipe_Rec_or_Play) Then
    ' Do nothing, at this moment there are no recipe timestamps available ????

   Else ' Must be a normal realtime or historic view

    For i As Int32 = 0 To (X_NrOfTicks - 1)
     ' X_NrOfTicks must be at least 2. Example: 5 ticks over 2 hours gives a label every 30
     ' minutes.
     Dim start_x As Single = ChartArea.X + (i * (ChartArea.Width / (X_NrOfTicks - 1)))
     Dim start_y As Single = ChartArea.Y + ChartArea.Height

     TextRect.X = start_x - 20
     TextRect.Y = start_y + 10

     Dim NewTime As DateTime = (p.Time_Start.AddHours(i * (p.View_NrHours / (X_NrOfTicks - 1))))
     Dim TimeString As String

     If (M_ShowRelativeTimeAxis) Then
      ' Relative mode shows elapsed time since TimeAxisOffset instead of clock time.
      Dim tmpTime As TimeSpan = (NewTime.Subtract(M_TimeAxisOffset))
      TimeString = clsRecipe_by_RoR.TypicalTimeSpanString(tmpTime.TotalSeconds)

     Else
      TimeString = NewTime.ToString("HH:mm.ss")

     End If

     StringFormat.FormatFlags = StringFormatFlags.LineLimit

     g.DrawString(TimeString, LabelFont, LabelBrush, TextRect, StringFormat)
    Next
   End If
  End If
 End Sub
#End Region

#Region " Draw the trendcursor "
 Public Sub DrawTrendCursor(ByVal g As Graphics, ByVal ClientArea As RectangleF)
  Dim TrendCursorPen As New Pen(Color.Gold, 3)
  Dim ChartArea As RectangleF = ClientArea

  ' Drawn only strictly inside the chart area, so a cursor on a border is hidden.
  If (M_TrendCursor_On And TrendCursor_X_Pos > ChartArea.X And TrendCursor_X_Pos < ChartArea.X + ChartArea.Width) Then
   g.DrawLine(TrendCursorPen, TrendCursor_X_Pos, ChartArea.Y, TrendCursor_X_Pos, ChartArea.Height + ChartArea.Y)

   If (Not IsNothing(M_TrendCursor_Comment)) Then
    If (M_TrendCursor_Comment.Length > 0) Then
     'Only draw a TrendCursor when there is data to write into the TrendCursor (e.g. empty lines are not allowed).
     Dim TextRect As RectangleF

     Dim StringFormat As New StringFormat
     Dim SizeF As SizeF = g.MeasureString(M_TrendCursor_Comment, LabelFont)

     TextRect.X = TrendCursor_X_Pos + 5
     ' The comment box is placed at a fixed height, independent of the data.
     TextRect.Y = M_TrendCursor_Y_Pos
     TextRect.Width = SizeF.Width
     TextRect.Height = SizeF.Height

     g.FillRectangle(TrendCursorBrush, TextRect)

     StringFormat.FormatFlags = StringFormatFlags.LineLimit Or StringFormatFlags.NoClip
     g.DrawString(M_TrendCursor_Comment, LabelFont, Brushes.Black, TextRect, StringFormat)

    End If
   End If
  End If

  TrendCursorPen.Dispose()
 End Sub
#End Region
#End Region

#Region " Trend Pan and Zoom "
 ''' <summary>
 ''' Moves the visible area to the left. This means that you are looking backwards in time
 ''' </summary>
 ''' <param name="Factor">Speed factor (1.0 is the default value, use 0.5 to move halve a page left, use 2 to move two pages left)</param>
 ''' <remarks></remarks>
 Public Sub Pan_Left(Optional ByVal Factor As Single = 1.0F)
  For Each p As clsTrendPen In TrendPens
   p.TimingModus = clsTrendPen.tTimingModus.Historical
   ' Every pen switches to historical mode. Example: a 4 h view with Factor 0.5 ends 2 hours
   ' earlier.
   p.DataRefresh(Nothing, p.Time_End.AddHours((-p.View_NrHours) * Factor), False)
  Next

  SetupTrendBackground()
  PB1.Refresh()
 End Sub

 ''' <summary>
 ''' Moves the visible area to the right. This means that you are looking futhehr in time.
 ''' </summary>
 ''' <param name="Factor">Speed factor (1.0 is the default value, use 0.5 to move halve a page right, use 2 to move two pages right)</param>
 ''' <remarks></remarks>
 Public Sub Pan_Right(Optional ByVal Factor As Single = 1.0F)
  Dim NOWTime As DateTime = Now
  Dim EndTime As DateTime

  For Each p As clsTrendPen In TrendPens
   EndTime = p.Time_End
   ' The end is clamped to Now; reaching Now still leaves the pens in historical mode.
   If (EndTime.AddHours(p.View_NrHours * Factor) < NOWTime) Then
    EndTime = EndTime.AddHours((p.View_NrHours) * Factor)
   Else
    EndTime = NOWTime
   End If

   p.TimingModus = clsTrendPen.tTimingModus.Historical
   p.DataRefresh(Nothing, EndTime, False)
  Next

  SetupTrendBackground()
  PB1.Refresh()
 End Sub

 ''' <summary>
 ''' Modifies the number of hours that you see when looking into the past
 ''' </summary>
 ''' <param name="Percentage">Percentage to change the current zoomlevel</param>
 ''' <param name="NrOfHours">New number of hours to display</param>
 ''' <remarks></remarks>
 Public Sub Zoom(Optional ByVal Percentage As Single = 100.0F, Optional ByVal NrOfHours As Single = 0.0F)

  For Each p As clsTrendPen In TrendPens
   ' A nonzero NrOfHours wins. A percentage applies only strictly between 5 and 500; example: 50
   ' halves the view. The timing mode is not changed.
   If (NrOfHours <> 0) Then
    p.View_NrHours = NrOfHours
   ElseIf (Percentage > 5) And (Percentage < 500) Then
    p.View_NrHours = (Percentage / 100.0) * p.View_NrHours
   End If
  Next

  SetupTrendBackground()
  PB1.Refresh()
 End Sub

 ''' <summary>
 ''' Combination of Zoom and Pan. First move the new endtime to the posistion and then set the new start time.
 ''' </summary>
 ''' <param name="EndTime">Selected new (future) time of the trend</param>
 ''' <param name="StartTime">Starttime of the datarows. If #0:00AM# than take old starttime</param>
 ''' <remarks>EndTime must always be provided.</remarks>
 Public Sub PanAndZoom(ByVal EndTime As DateTime, Optional ByVal StartTime As DateTime = #12:00:00 AM#)

  For Each p As clsTrendPen In TrendPens
   p.TimingModus = clsTrendPen.tTimingModus.Historical
   ' #12:00:00 AM# is the default DateTime, so an omitted StartTime means no start time is passed.
   If (StartTime = #12:00:00 AM#) Then
    p.DataRefresh(Nothing, EndTime, False)
   Else
    p.DataRefresh(StartTime, EndTime, False)
   End If
  Next

  SetupTrendBackground()
  PB1.Refresh()
 End Sub

#End Region

#Region " Handle the mouse commands "
 Private Function InsidePenArea(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
  Dim RetVal As Boolean

  ' Strict bounds, so a click exactly on a margin line is outside.
  If ((e.X > MAR_LEFT) And _
      (e.Y > MAR_TOP) And _
      (e.X < PB1.Width - MAR_RIGHT) And _
      (e.Y < PB1.Height - MAR_BOT)) Then
   RetVal = True
  End If

  Return RetVal
 End Function
 Private Sub PB1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB1.MouseDown
  Dim MaxPoints As Int32
  Dim FoundPen As Int32
  Dim TimeStampToDraw As DateTime

  ' Raised on every press, also outside the plot area and with no pens.
  RaiseEvent TrendMouseDown()

  If ((InsidePenArea(e)) And (TrendPens.Count > 0)) Then

   If (e.Button = Windows.Forms.MouseButtons.Left) Then
    SelectDate1 = DirectCast(TrendPens(0), clsTrendPen).X_To_ExactTimeStamp(e.X, PB1.Width - (MAR_LEFT + MAR_RIGHT), MAR_LEFT)
    DragStart = True

    SelectionArea_X = e.X
    SelectionArea.Y = MAR_TOP
    SelectionArea.Height = PB1.Height - MAR_TOP - MAR_BOT

    '********************************************************************************************************
    ' The selected pen must have data available
    '********************************************************************************************************
    Dim Indx As Int32 = 0
    FoundPen = 0

    ' The cursor snaps to the pen with the most points. MaxPoints starts at 0, so with all pens
    ' empty, or on a tie, the earliest pen is used.
    For Each p As clsTrendPen In TrendPens
     If (p.DataArray.Count > MaxPoints) Then
      FoundPen = Indx
      MaxPoints = p.DataArray.Count
     End If
     Indx += 1
    Next

    ' Search a point corresponding with the position, exact match not necessary!

    TimeStampToDraw = DirectCast(TrendPens(FoundPen), clsTrendPen).X_To_DataPointTimeStamp(e.X, PB1.Width - (MAR_LEFT + MAR_RIGHT), MAR_LEFT)
    ' A default date means no data point was found, so the cursor stays at the mouse X.
    If (TimeStampToDraw <> #12:00:00 AM#) Then
     TrendCursor_X_Pos = DirectCast(TrendPens(FoundPen), clsTrendPen).TimeStamp_To_X(TimeStampToDraw, PB1.Width - (MAR_LEFT + MAR_RIGHT), MAR_LEFT)
    Else
     TrendCursor_X_Pos = e.X
    End If


    PB1.Refresh()

    RaiseEvent TrendCursorPositionChanged()
   ElseIf (e.Button = Windows.Forms.MouseButtons.Right) Then
    SmartPanDate1 = DirectCast(TrendPens(0), clsTrendPen).X_To_ExactTimeStamp(e.X, PB1.Width - (MAR_LEFT + MAR_RIGHT), MAR_LEFT)
    SmartPanStart = True

   End If
  End If
 End Sub

 Private Sub PB1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB1.MouseMove
  ' A left press becomes a zoom selection only after more than 20 px of horizontal movement, so a
  ' plain click just places the cursor.
  If ((DragStart = True) And (Math.Abs(e.X - SelectionArea_X) > 20)) Then
   DragBusy = True
  End If

  If (DragBusy = True) Then
   ' Keeps the width positive for leftward drags by anchoring at the mouse.
   If (e.X > SelectionArea_X) Then
    SelectionArea.X = SelectionArea_X
    SelectionArea.Width = e.X - SelectionArea_X
   Else
    SelectionArea.X = e.X
    SelectionArea.Width = SelectionArea_X - e.X
   End If

   System.Windows.Forms.Cursor.Current = Cursors.VSplit
   PB1.Refresh()
  End If

  If (SmartPanStart = True) Then
   ' Any movement after a right press counts as a pan, with no distance threshold.
   SmartPanBusy = True

  End If

  If (SmartPanBusy = True) Then
   System.Windows.Forms.Cursor.Current = Cursors.NoMoveHoriz
  End If

 End Sub

 Private Sub PB1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB1.MouseUp
  If (TrendPens.Count > 0) Then

   If ((e.Button = Windows.Forms.MouseButtons.Left) And (DragBusy = True)) Then
    Dim ZoomStart As Date
    Dim ZoomEnd As Date

    Dim MX As Double = e.X
    ' Clamped to the plot area so a release outside still yields a time within the view.
    If (MX < MAR_LEFT) Then
     MX = MAR_LEFT
    End If
    If (MX > PB1.Width - MAR_RIGHT) Then
     MX = PB1.Width - MAR_RIGHT
    End If


    SelectDate2 = DirectCast(TrendPens(0), clsTrendPen).X_To_ExactTimeStamp(MX, PB1.Width - (MAR_LEFT + MAR_RIGHT), MAR_LEFT)

    ' Selection may be made in either direction; start is always the earlier time.
    If (SelectDate2 > SelectDate1) Then
     ZoomStart = SelectDate1
     ZoomEnd = SelectDate2
    Else
     ZoomStart = SelectDate2
     ZoomEnd = SelectDate1
    End If

    ' The control only reports the ordered, clamped selection; zooming is left to the AreaZoom
    ' handler.
    RaiseEvent AreaZoom(ZoomStart, ZoomEnd)

   ElseIf ((e.Button = Windows.Forms.MouseButtons.Right) And (SmartPanBusy = True)) Then

    Dim MX As Double = e.X
    If (MX < MAR_LEFT) Then
     MX = MAR_LEFT
    End If
    If (MX > PB1.Width - MAR_RIGHT) Then
     MX = PB1.Width - MAR_RIGHT
    End If

    ' Convert 
    SmartPanDate2 = DirectCast(TrendPens(0), clsTrendPen).X_To_ExactTimeStamp(MX, PB1.Width - (MAR_LEFT + MAR_RIGHT), MAR_LEFT)
    ' New end time is Time_End minus the drag distance in time, so dragging right moves the view
    ' back. Example: a drag spanning +10 minutes gives an end 10 minutes earlier. The control does
    ' not pan itself; the AreaPan handler applies it.
    RaiseEvent AreaPan(DirectCast(TrendPens(0), clsTrendPen).Time_End.Subtract(SmartPanDate2.Subtract(SmartPanDate1)))

   End If
  End If
  ' Flags are reset on every release, for either button and even with no pens, so a drag never
  ' carries over to the next press.
  DragBusy = False
  DragStart = False

  SmartPanStart = False
  SmartPanBusy = False

  System.Windows.Forms.Cursor.Current = Cursors.Default
 End Sub
#End Region

End Class
