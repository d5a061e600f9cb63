Public Class clsTempIndicator
    ''' <summary>
    ''' Shared by all indicators, so only one can start a drag at a time. A left-button MouseUp on
    ''' any indicator clears it.
    ''' </summary>
    Private Shared AnyDragBusy As Boolean 'prevent more than one object dragging at a time.
    Public IndicatorText As String      'The actual indicator text
    Public PrefixText As String
    Public ShowPrefix As Boolean
    Public RelLocation As PointF        'location of the indicator expressed in terms of % (0-1) with respect to the whole image
    Private Location As Point           'the absolute location that this indicator displays at
    Private Type As IndicatorType = IndicatorType.Type1 'this will determine how the indicator is displayed when drawn
    Private MySize As SizeF             'cached size of the printed element
    Private DragOffset_X As Integer         'offset position from where we initially grabbed the object
    Private DragOffset_Y As Integer
    Private DragEnable As Boolean       'mouse pressed down (enable dragging)
    Private Highlighted As Boolean
    Public DraggingBusy As Boolean      'this flag will only become true when a drag is positively detected. False otherwise.
    Public EditMode As Boolean          'if true, the indicator can be moved with the mouse
    Public LabelColor As Color          'the foreground and background color of the indicator text
    Public Indicator_ID As Integer
    Public Measurement_ID As Integer
    Public Zone As GlobalsCommon.ZoneId
    Public Enum IndicatorType
        Type1 = 1
        Type2 = 2
    End Enum

    ''' <summary>
    ''' This needs a non-zero size, or the result is infinite or NaN. For example, X = 200 on an
    ''' 800-wide image gives 0.25.
    ''' </summary>
    Public Sub SaveRelativeLocation(ObjectWidth As Single, ObjectHeight As Single)
        RelLocation.X = Location.X / ObjectWidth
        RelLocation.Y = Location.Y / ObjectHeight
    End Sub

    Public Sub LoadRelativeLocation(ObjectWidth As Single, ObjectHeight As Single)
        'loads the relative location to refresh the absolute position
        'on the display. We need to call this function when the image has been resized.
        Location.X = CInt(RelLocation.X * ObjectWidth)
        Location.Y = CInt(RelLocation.Y * ObjectHeight)
    End Sub

    ''' <summary>
    ''' This only hits outside edit mode. It uses the size from the last draw, so it never hits
    ''' before the first draw.
    ''' </summary>
    Public Function RegionClicked(e As System.Windows.Forms.MouseEventArgs) As Boolean
        Dim clickmargin As Integer = 0
        If e.X > Location.X - clickmargin And e.X < Location.X + MySize.Width + clickmargin And _
            e.Y > Location.Y - clickmargin And e.Y < Location.Y + MySize.Height + clickmargin And _
            EditMode = False Then
            RegionClicked = True
        End If
    End Function

    Public Sub MouseDown(e As System.Windows.Forms.MouseEventArgs)
        ' The bounds are strict, so the outer edge of the box does not start a drag.
        If e.X > Me.Location.X And e.X < Me.Location.X + MySize.Width And _
            e.Y > Me.Location.Y And e.Y < Me.Location.Y + MySize.Height And _
            e.Button = System.Windows.Forms.MouseButtons.Left And EditMode = True And _
            AnyDragBusy = False Then
            'enable dragging of this object
            DragOffset_X = e.X - Me.Location.X
            ' Keeping the grab offset stops the box from jumping so its corner sits under the
            ' cursor.
            DragOffset_Y = e.Y - Me.Location.Y
            AnyDragBusy = True
            DragEnable = True
        End If
    End Sub

    Public Sub MouseMove(e As System.Windows.Forms.MouseEventArgs)
        ' The button state is not checked here; DragEnable alone marks a held press.
        If DragEnable = True And EditMode = True Then     'mouse was already held down. Test for Drag.
            'an actual drag operation is detected if and only if the above test is true.
            Me.Location.X = e.X - DragOffset_X
            Me.Location.Y = e.Y - DragOffset_Y
            DraggingBusy = True
        End If
    End Sub

    Public Sub MouseUp(e As System.Windows.Forms.MouseEventArgs)
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ' A click without any movement leaves the position unchanged.
            If DraggingBusy = True Then
                Me.Location.X = e.X - DragOffset_X
                Me.Location.Y = e.Y - DragOffset_Y
            End If
            DragEnable = False
            DraggingBusy = False
            AnyDragBusy = False
        End If
    End Sub

    Public Sub DrawIndicator(dwg As Graphics)
        Dim brush As New SolidBrush(LabelColor)
        Dim outline_dark As New Pen(Color.DarkGray, 1)
        Dim outline_light As New Pen(Color.White, 1)
        Dim font As New Font("Arial", 12, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim txtbrush As SolidBrush
        Dim format As StringFormat
        Dim tmpstr As String
        ' The text is black only on a white label and white on every other colour.
        If LabelColor = Color.White Then
            txtbrush = New SolidBrush(Color.FromKnownColor(KnownColor.Black))
        Else
            txtbrush = New SolidBrush(Color.FromKnownColor(KnownColor.White))
        End If
        format = New StringFormat(StringFormatFlags.LineLimit)

        Select Case Type
            Case IndicatorType.Type1
                ' Only Type1 measures and draws. The box and hit area follow IndicatorText even
                ' when edit mode shows the ID string.
                MySize = dwg.MeasureString(IndicatorText, font)
                dwg.FillRectangle(brush, Location.X, Location.Y, MySize.Width, MySize.Height)                               'shade
                dwg.DrawLine(outline_light, Location.X, Location.Y, Location.X + MySize.Width, Location.Y)                  'top
                dwg.DrawLine(outline_dark, Location.X + MySize.Width, Location.Y, Location.X + MySize.Width, Location.Y + MySize.Height)    'right
                dwg.DrawLine(outline_dark, Location.X, Location.Y + MySize.Height, Location.X + MySize.Width, Location.Y + MySize.Height)   'bottom
                dwg.DrawLine(outline_light, Location.X, Location.Y, Location.X, Location.Y + MySize.Height)                 'left
                If EditMode = True Then
                    tmpstr = "[" & Indicator_ID & "] {" & Measurement_ID & "}"
                Else
                    tmpstr = IndicatorText
                End If
                dwg.DrawString(tmpstr, font, txtbrush, Location.X, Location.Y, format)
            Case Else

        End Select
        brush.Dispose()
        outline_dark.Dispose()
        outline_light.Dispose()
        font.Dispose()
        txtbrush.Dispose()
        format.Dispose()
    End Sub
End Class
