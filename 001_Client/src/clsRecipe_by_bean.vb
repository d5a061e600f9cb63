''' <summary>
''' Holds a temperature recipe as a list of curve points and plays it back. Each point pairs a
''' fraction of the run time (0 to 1) with a temperature, and the list is kept sorted by that
''' fraction through AddCurvePoint and ReSortCurvePoints. VisualizeCurve draws the axes and the
''' polyline, and stores each dot's pixel rectangle back on its point. Setting CurrentState to PLAY
''' stamps a start time. TmrTick, called repeatedly, then converts elapsed seconds into Progress,
''' interpolates the setpoint, raises buzzer and finish events, and resets to STOPPED at the end.
''' SaveRecipe and LoadRecipe write and read a line-per-value text file with values scaled by 1000.
''' </summary>
Public Class clsRecipe_by_bean
    Public Const DEFAULT_NAME As String = "NoName"
    Public Const DEFAULT_EXTENSION As String = ".RC2"
    Enum STATES
        STOPPED
        PLAY
    End Enum
    Enum POINT_ATTRIBUTES
        MIDDLEPOINT
        STARTPOINT
        ENDPOINT
    End Enum
    ''' <summary>
    ''' Untyped ArrayList of CurvePoint. Drawing and interpolation walk it in list order and assume
    ''' ascending X_Position, so add points through AddCurvePoint or call ReSortCurvePoints after
    ''' changing an X value.
    ''' </summary>
    Public CurvePoints As ArrayList
    Public RecipeName As String
    Public X_axis_Max As Single = 1200 '<--- Maximum time for recipe in seconds
    Private m_DefaultPath As String

    Private m_CurrentState As STATES

    ''' <summary>
    ''' The value #1/1/1980# is a sentinel meaning "not playing". TmrTick compares against it, and
    ''' ResetRecipe restores it.
    ''' </summary>
    Private m_Play_StartTime As DateTime = #1/1/1980#
    ''' <summary>
    ''' Fraction of the run elapsed. TmrTick sets it, DrawCurve places the gold cursor at it, and
    ''' ResetRecipe returns it to 0.
    ''' </summary>
    Public Progress As Single

    ''' <summary>
    ''' Both tick counts must be at least 2, because DrawAxis spaces ticks by the count minus one.
    ''' </summary>
    Public Y_NrOfTicks As Integer = 5 '<--- Number of ticks for Y-Axis
    Public X_NrOfTicks As Integer = 5 '<--- Number of ticks for X-Axis

    Public LabelFont As New Font("Tahoma", 10, FontStyle.Regular, GraphicsUnit.Pixel)
    Public LabelBrush As New SolidBrush(Color.Black)
    Public TrendBackgroundTextBrush As New SolidBrush(Color.FromArgb(172, 172, 172))
    Public TitleFont As New Font("Arial", 16, FontStyle.Bold, GraphicsUnit.Pixel)
    Public TrendBackgroundTextFont As New Font("Comic Sans MS", 25, FontStyle.Bold, GraphicsUnit.Pixel)

    Public Event TemperatureChange(ByVal NewTemperature As Integer)
    Public Event RecipeContentsChanged()
    Public Event RecipeStateChanged()
    Public Event RecipeFinished()
    Public Event BuzzerRequested()

    ''' <summary>
    ''' A single curve vertex. X_Position is clamped into 0..1, while Temperature only accepts
    ''' values within the GlobalsCommon Y-axis limits.
    ''' </summary>
    Public Class CurvePoint
        Public ImagePosition As Rectangle
        Public PointAttribute As POINT_ATTRIBUTES ' Start, Middle or Endpoint
        Public attrib_BuzzerPoint As Boolean
        Public BuzzerFired As Boolean '<--- Flag to indicated that buzzer alarm was generated
        ''' <summary>
        ''' These are shared by all points and rewritten on every DrawCurve call. They are the
        ''' pixel-to-fraction and pixel-to-temperature scale of the last drawn area.
        ''' </summary>
        Public Shared PixelTo_X As Single
        Public Shared PixelTo_Y As Single
        ''' <summary>
        ''' If T is outside the axis limits, the Temperature setter ignores it, so the point keeps
        ''' the Single default of 0.
        ''' </summary>
        Public Sub New(ByVal Type As POINT_ATTRIBUTES, ByVal X As Single, ByVal T As Single, Optional ByVal IsBuzzerPoint As Boolean = False)
            PointAttribute = Type
            X_Position = X
            Temperature = T
            If IsBuzzerPoint Then
                attrib_BuzzerPoint = True
            End If
        End Sub
        Private mX_Position As Single
        Public Property X_Position As Single
            Get
                Return mX_Position
            End Get
            Set(ByVal value As Single)
                ' Clamps rather than rejects: 1.3 becomes 1 and -0.2 becomes 0.
                mX_Position = value
                If mX_Position < 0 Then
                    mX_Position = 0
                End If
                If mX_Position > 1.0 Then
                    mX_Position = 1
                End If
            End Set
        End Property
        Private mTemperature As Single
        Public Property Temperature As Single
            Get
                Return mTemperature

            End Get
            Set(ByVal value As Single)
                ' Out-of-range values are dropped and the previous temperature stays, unlike the
                ' clamping in X_Position.
                If value >= GlobalsCommon.Axis_Y_Min_a And value <= GlobalsCommon.Axis_Y_Max_a Then
                    mTemperature = value
                End If
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Each call re-sorts the whole list and raises RecipeContentsChanged once.
    ''' </summary>
    Public Sub AddCurvePoint(ByVal NewPoint As CurvePoint)
        CurvePoints.Add(NewPoint)
        ReSortCurvePoints()
    End Sub
    Public Sub ReSortCurvePoints()
        ' ArrayList.Sort is not stable, so points with equal X_Position can swap places.
        CurvePoints.Sort(New myComparer)
        RaiseEvent RecipeContentsChanged()
    End Sub

    Public Sub New(ByVal DefaultPath As String)
        m_DefaultPath = DefaultPath
        CurvePoints = New ArrayList '<--- Create Collection of CurvePoints
        ' The default profile is already in X order, so it is added directly without sorting. Each
        ' temperature is kept only if it lies within the axis limits.
        CurvePoints.Add(New CurvePoint(POINT_ATTRIBUTES.STARTPOINT, 0.0, 30))
        CurvePoints.Add(New CurvePoint(POINT_ATTRIBUTES.MIDDLEPOINT, 0.3, 30))
        CurvePoints.Add(New CurvePoint(POINT_ATTRIBUTES.MIDDLEPOINT, 0.6, 70))
        CurvePoints.Add(New CurvePoint(POINT_ATTRIBUTES.ENDPOINT, 1.0, 180, True))
        m_CurrentState = STATES.STOPPED
        RecipeName = DEFAULT_NAME
        RaiseEvent RecipeContentsChanged()
    End Sub
    ''' <summary>
    ''' Insets the PictureBox by fixed margins to leave room for labels. A 400x300 box gives a trend
    ''' area at (35,10) of size 315x240.
    ''' </summary>
    Public Sub VisualizeCurve(ByVal PB As PictureBox, ByVal g As Graphics, ByVal BackgroundText As String)
        '-- Calculate trend area --
        Dim LeftOffset As Integer = 35
        Dim TopOffset As Integer = 10
        Dim BottomOffset As Integer = 50
        Dim RightOffset As Integer = 50
        Dim R As RectangleF
        R.X = LeftOffset
        R.Y = TopOffset
        R.Width = PB.Width - LeftOffset - RightOffset
        R.Height = PB.Height - TopOffset - BottomOffset

        DrawAxis(g, R, BackgroundText)
        DrawCurve(g, R)
    End Sub

    ''' <summary>
    ''' Draws the Y axis with Y_NrOfTicks value labels from Min at the bottom to Max at the top, and
    ''' the X axis with time labels. It then adds the unit text, the recipe name and the background
    ''' text. Only the two pens are disposed.
    ''' </summary>
    Public Sub DrawAxis(ByVal g As Graphics, ByVal ClientArea As RectangleF, ByVal BackgroundText As String)
        Dim blackPen As New Pen(Color.Black, 2)
        Dim AxisPen As New Pen(Color.Black, 1)
        Dim R As RectangleF = ClientArea
        Dim Max As Single = GlobalsCommon.Axis_Y_Max_a
        Dim Min As Single = GlobalsCommon.Axis_Y_Min_a
        g.DrawLine(blackPen, R.X, R.Y, R.X, R.Height + R.Y)

        Dim sf As New StringFormat
        Dim LabelRectangle As New RectangleF
        LabelRectangle.Width = 75
        LabelRectangle.Height = 30
        Dim X As Single, Y As Single
        Dim Tick As Integer
        Dim txt As String
        Dim ValueY As Single
        For Tick = 0 To Y_NrOfTicks - 1
            X = R.X
            ' Tick 0 sits at the bottom edge. With height 240, origin 10 and 5 ticks, the spacing
            ' is 60, so tick 2 lands at 240 - 120 + 10 = 130.
            Y = R.Height - (Tick * (R.Height / (Y_NrOfTicks - 1))) + R.Y
            g.DrawLine(AxisPen, X, Y, X - 5, Y)
            LabelRectangle.X = X - 30
            LabelRectangle.Y = Y - (LabelFont.Height / 2)
            ' Labels are evenly spaced in value. With limits 0 and 200 and 5 ticks they read 0,
            ' 50, 100, 150, 200 before formatting by GlobalsCommon.Value_C_or_F.
            ValueY = Tick * ((Max - Min) / (Y_NrOfTicks - 1)) + Min
            txt = GlobalsCommon.Value_C_or_F(ValueY, False, False)
            sf.FormatFlags = StringFormatFlags.NoClip Or StringFormatFlags.LineLimit
            g.DrawString(txt, LabelFont, LabelBrush, LabelRectangle, sf)
        Next Tick

        g.DrawLine(blackPen, R.X, R.Height + R.Y, R.Width + R.X, R.Height + R.Y)
        Dim ValueX As Single
        Dim Tix As TimeSpan
        Dim RetMin As Integer
        Dim RetSec As Integer
        Dim strTime As String
        For Tick = 0 To X_NrOfTicks - 1
            ' Ticks run from the left edge to the right edge in steps of Width/(X_NrOfTicks-1).
            ValueX = R.X + (Tick * (R.Width / (X_NrOfTicks - 1)))
            ValueY = R.Y + R.Height
            g.DrawLine(AxisPen, ValueX, ValueY, ValueX, ValueY + 5)
            LabelRectangle.X = ValueX - 20
            LabelRectangle.Y = ValueY + 15
            ' Example: X_axis_Max 1200 with 5 ticks puts labels every 300 s, "5:00" apart. An
            ' hour or more counts on in minutes, so 4200 s shows as "70:00".
            Tix = New TimeSpan(0, 0, CInt(Tick * (X_axis_Max / (X_NrOfTicks - 1))))
            RetMin = CInt(Math.Floor(Tix.TotalMinutes))
            RetSec = Tix.Seconds
            strTime = CStr(RetMin) & ":" & RetSec.ToString("d02")
            sf.FormatFlags = StringFormatFlags.LineLimit
            g.DrawString(strTime, LabelFont, LabelBrush, LabelRectangle, sf)
        Next Tick

        '-- Draw Unit info --
        LabelRectangle.X = R.X - 35
        LabelRectangle.Y = R.Y + 15
        LabelRectangle.Width = 100
        LabelRectangle.Height = 50
        g.DrawString(GlobalsCommon.Units_C_or_F(), LabelFont, LabelBrush, LabelRectangle, sf)

        '-- Draw Title --
        LabelRectangle.X = (R.Width / 2) - 20
        LabelRectangle.Y = R.Y - 5
        LabelRectangle.Width = 300
        LabelRectangle.Height = 50
        g.DrawString(RecipeName, TitleFont, Brushes.Gray, LabelRectangle, sf)

        '-- Draw Background Text --
        LabelRectangle.X = R.X + 15
        LabelRectangle.Y = R.Y + 5
        LabelRectangle.Width = 400
        LabelRectangle.Height = 200
        g.DrawString(BackgroundText, TrendBackgroundTextFont, TrendBackgroundTextBrush, LabelRectangle, sf)

        blackPen.Dispose()
        AxisPen.Dispose()
    End Sub
    ''' <summary>
    ''' Clamps the value to the axis limits, maps it linearly onto the height, and flips it because
    ''' screen Y grows downward. With limits 0..200, height 240 and origin 10, a value of 50 gives
    ''' 60, then 240 - 60 + 10 = 190.
    ''' </summary>
    Private Function Value_To_Y(ByVal Value As Double, ByVal ClientHeight As Double, ByVal Y_Origin As Double) As Double
        Dim Ret As Double
        Dim Data_min As Single = GlobalsCommon.Axis_Y_Min_a
        Dim Data_Max As Single = GlobalsCommon.Axis_Y_Max_a

        ' Limit value to its range
        Value = Math.Max(Value, Data_min)
        Value = Math.Min(Value, Data_Max)

        Ret = (Value - Data_min) * (ClientHeight / (Data_Max - Data_min))
        Ret = ClientHeight - Ret + Y_Origin
        Return Ret
    End Function
    ''' <summary>
    ''' Joins consecutive points in list order with red segments and puts an 8x8 dot on each point,
    ''' yellow for buzzer points. It records each dot's rectangle in ImagePosition and then draws
    ''' the progress cursor unless HideCursor is set.
    ''' </summary>
    Public Sub DrawCurve(ByVal g As Graphics, ByVal R As RectangleF, Optional ByVal HideCursor As Boolean = False)
        Dim PointCounter As Integer = 0
        Dim CurvePen As New Pen(Color.Red, 1)
        Dim X1, X2, Y1, Y2 As Single
        Dim Max As Single = GlobalsCommon.Axis_Y_Max_a
        Dim Min As Single = GlobalsCommon.Axis_Y_Min_a

        Dim Dot_Size As Single
        For Each NextPoint As CurvePoint In CurvePoints
            If PointCounter = 0 Then
                X1 = (NextPoint.X_Position * R.Width) + R.X
                Y1 = Value_To_Y(NextPoint.Temperature, R.Height, R.Y)
            Else
                X2 = (NextPoint.X_Position * R.Width) + R.X
                Y2 = Value_To_Y(NextPoint.Temperature, R.Height, R.Y)
                g.DrawLine(CurvePen, X1, Y1, X2, Y2)
                ' Moves the segment end into the start, so after either branch X1/Y1 hold the
                ' current point's pixel, which the dot uses.
                X1 = X2 : Y1 = Y2
            End If
            Dot_Size = 4
            Dim Dot_Rectangle As Rectangle
            ' Rectangle fields are Integer, so the Single centre is rounded on assignment.
            Dot_Rectangle.X = X1 - Dot_Size
            Dot_Rectangle.Y = Y1 - Dot_Size
            Dot_Rectangle.Width = Dot_Size * 2.0
            Dot_Rectangle.Height = Dot_Size * 2.0
            If NextPoint.attrib_BuzzerPoint Then
                g.FillEllipse(Brushes.Yellow, Dot_Rectangle)
            Else
                g.FillEllipse(Brushes.Red, Dot_Rectangle)
            End If
            NextPoint.ImagePosition = Dot_Rectangle
            ' The same values are recomputed on every pass, since they depend only on R. An empty
            ' list leaves the previous values in place.
            CurvePoint.PixelTo_X = 1.0 / R.Width
            CurvePoint.PixelTo_Y = (Max - Min) / R.Height
            PointCounter += 1
        Next NextPoint

        '-- Moving cursor --
        CurvePen.Color = Color.Gold
        CurvePen.Width = 3
        ' The cursor is a full-height vertical line at Progress of the width.
        X1 = R.X + (R.Width * Progress)
        Y1 = R.Y
        X2 = X1
        Y2 = R.Y + R.Height
        If HideCursor = False Then
            g.DrawLine(CurvePen, X1, Y1, X2, Y2)
        End If

        CurvePen.Dispose()
    End Sub
    ''' <summary>
    ''' Stops playback, restores the start-time sentinel and zero progress, and clears every
    ''' BuzzerFired flag so the buzzers can fire again on the next run.
    ''' </summary>
    Private Sub ResetRecipe()
        m_CurrentState = STATES.STOPPED
        m_Play_StartTime = #1/1/1980#
        Progress = 0.0
        For Each item As CurvePoint In CurvePoints
            item.BuzzerFired = False
        Next item
        RaiseEvent RecipeStateChanged()
    End Sub
    Public Property CurrentState As STATES
        Get
            Return m_CurrentState
        End Get
        Set(ByVal value As STATES)
            ' Only a real change acts. Assigning PLAY while already playing does not restart the
            ' clock.
            If value <> m_CurrentState Then
                m_CurrentState = value
                Select Case m_CurrentState
                    Case STATES.PLAY
                        m_Play_StartTime = Now
                    Case STATES.STOPPED
                        ' ResetRecipe raises RecipeStateChanged itself, so a change to STOPPED
                        ' through this property raises that event twice.
                        ResetRecipe()
                End Select
                RaiseEvent RecipeStateChanged()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Finds the first pair of neighbours with CP1.X ≤ X_Perc &lt; CP2.X and interpolates linearly.
    ''' For (0.3,30) and (0.6,70) at 0.45, m = 0.5, giving 50. It returns -1 when X_Perc is out of
    ''' 0..1, when there are fewer than 3 points, or when no pair brackets the value, which includes
    ''' X_Perc equal to the last point's X. A zero-width pair never matches, so no division by zero
    ''' occurs.
    ''' </summary>
    Public Function InterpolateSetpoint(ByVal X_Perc As Single) As Single
        Dim RetY As Single = -1
        If X_Perc >= 0 And X_Perc <= 1.0 And CurvePoints.Count >= 3 Then
            For index As Integer = 0 To CurvePoints.Count - 2
                Dim CP1 As CurvePoint = CurvePoints(index)
                Dim CP2 As CurvePoint = CurvePoints(index + 1)
                Dim DeltaY As Single
                Dim m As Single
                If X_Perc >= CP1.X_Position And X_Perc < CP2.X_Position Then
                    DeltaY = CP2.Temperature - CP1.Temperature
                    m = (X_Perc - CP1.X_Position) / (CP2.X_Position - CP1.X_Position)
                    RetY = CP1.Temperature + (m * DeltaY)
                    Exit For
                End If
            Next
        End If

        Return RetY
    End Function
    ''' <summary>
    ''' Returns True for the first buzzer point whose X has been reached and has not fired yet, and
    ''' marks it fired. At most one point fires per call, so several points passed at once fire on
    ''' successive calls.
    ''' </summary>
    Public Function CheckBuzzerAttribute(ByVal X_Perc As Single) As Boolean
        Dim RetCheck As Boolean
        If X_Perc >= 0 And X_Perc <= 1.0 And CurvePoints.Count >= 3 Then
            For index As Integer = 0 To CurvePoints.Count - 1
                Dim CP As CurvePoint = CurvePoints(index)
                If X_Perc >= CP.X_Position And CP.BuzzerFired = False And CP.attrib_BuzzerPoint = True Then
                    RetCheck = True
                    CP.BuzzerFired = True
                    Exit For
                End If
            Next
        End If
        Return RetCheck
    End Function
    Public Sub TmrTick()
        ' Static locals in an instance method persist per instance between calls.
        Static LastSetpoint As Integer = -1
        Static Setpoint As Integer

        ' While stopped, the setpoint follows the first point's temperature instead of
        ' interpolating.
        If m_Play_StartTime <> #1/1/1980# Then
            '-- Calculate Progess Percentage --
            Progress = (Now.Subtract(m_Play_StartTime)).TotalSeconds / X_axis_Max
            '-- Check if recipe has reached 100% --
            If Progress < 1.0 Then
                '-- Perform interpolation --
                Setpoint = CInt(InterpolateSetpoint(Progress)) '<--- This can change

                '-- Check if buzzer alarm is needed --
                If CheckBuzzerAttribute(Progress) Then
                    RaiseEvent BuzzerRequested()
                End If
            Else '<--- If recipe has reached 100%
                ' Checks at 1.0, so a buzzer on an endpoint at X = 1 still fires, since that X is
                ' never reached while Progress < 1.
                If CheckBuzzerAttribute(1.0) Then RaiseEvent BuzzerRequested()
                ' Raised before ResetRecipe, so handlers still see the PLAY state and Progress ≥
                ' 1.
                RaiseEvent RecipeFinished()
                ResetRecipe()
            End If
        Else
            If CurvePoints.Count > 0 Then
                ' The cast is needed because the ArrayList returns Object.
                Setpoint = CInt(CType(CurvePoints(0), CurvePoint).Temperature)
            End If
        End If

        ' TemperatureChange fires only when the whole-degree setpoint changes. LastSetpoint starts at
        ' -1, so a first setpoint of -1 raises nothing.
        If Setpoint <> LastSetpoint Then
            RaiseEvent TemperatureChange(Setpoint)
        End If
        LastSetpoint = Setpoint


    End Sub
    Public Class myComparer
        Implements System.Collections.IComparer
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
           Implements System.Collections.IComparer.Compare

            ' Maps the Single difference to -1/0/1. Converting it straight to Integer would turn
            ' small gaps such as 0.001 into 0 and treat the points as equal.
            Dim ret As Single = (CType(x, CurvePoint).X_Position - CType(y, CurvePoint).X_Position)
            If ret > 0 Then
                Return 1
            End If
            If ret < 0 Then
                Return -1
            End If
            Return 0

        End Function
    End Class
    ''' <summary>
    ''' Only saves when the name differs from DEFAULT_NAME, writing to m_DefaultPath\name.RC2. The
    ''' first line is X_axis_Max; each point then adds three lines: X×1000, temperature×1000, and
    ''' the buzzer flag (CLng(True) is -1). For example, X 0.3 and 70° are written as 300 and 70000.
    ''' After a successful save, playback is reset.
    ''' </summary>
    Public Sub SaveRecipe()
        Try
            If RecipeName <> DEFAULT_NAME Then
                Dim Filename As String = m_DefaultPath & "\" & RecipeName & DEFAULT_EXTENSION
                Dim FNum As Integer
                FNum = FreeFile()
                FileOpen(FNum, Filename, OpenMode.Output)
                WriteLine(FNum, CLng(X_axis_Max))
                For Each NextPoint As CurvePoint In CurvePoints
                    WriteLine(FNum, CLng(NextPoint.X_Position * 1000.0))           'X
                    WriteLine(FNum, CLng(NextPoint.Temperature * 1000.0))          'Y
                    WriteLine(FNum, CLng(NextPoint.attrib_BuzzerPoint))            'Buzzer_enabled
                Next
                FileClose(FNum)
                ResetRecipe()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error while saving Recipe")
        End Try
    End Sub
    ''' <summary>
    ''' Reads the length line, then X/temperature/buzzer triples until EOF, dividing by 1000. Errors
    ''' are reported in a message box.
    ''' </summary>
    Public Sub LoadRecipe(ByVal Filename As String)
        Dim FNum As Integer
        FNum = FreeFile()
        Dim StartPointCounter As Integer = 0
        Try

            FileOpen(FNum, Filename, OpenMode.Input)
            ' The list is cleared before reading, so a failure partway through leaves only the
            ' points read so far.
            CurvePoints.Clear()
            ' An empty file leaves the list empty and X_axis_Max unchanged.
            If Not EOF(FNum) Then
                X_axis_Max = CSng(LineInput(FNum))
                Do
                    Dim NewCurvePoint As New CurvePoint(POINT_ATTRIBUTES.MIDDLEPOINT, 0.0, 0.0)
                    NewCurvePoint.X_Position = CSng(CSng(LineInput(FNum)) / 1000.0)
                    ' Because the setter ignores out-of-range temperatures, such a value in the
                    ' file leaves this point at 0.
                    NewCurvePoint.Temperature = CSng(CSng(LineInput(FNum)) / 1000.0)
                    NewCurvePoint.attrib_BuzzerPoint = CBool(LineInput(FNum))
                    ' START and END marks follow file order, not the sorted position after
                    ' AddCurvePoint.
                    If StartPointCounter = 0 Then
                        NewCurvePoint.PointAttribute = POINT_ATTRIBUTES.STARTPOINT
                    End If
                    StartPointCounter += 1
                    AddCurvePoint(NewCurvePoint)
                    If EOF(FNum) Then
                        ' This works after the add because the list holds this same object.
                        NewCurvePoint.PointAttribute = POINT_ATTRIBUTES.ENDPOINT
                        Exit Do
                    End If

                Loop While True
            End If
            RaiseEvent RecipeContentsChanged()
            ResetRecipe()
            FileClose(FNum)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error while loading Recipe")
            FileClose(FNum)
        End Try

    End Sub

End Class
