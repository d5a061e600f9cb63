''' <summary>
''' A touch-friendly numeric entry control that draws its value and units in a picture box, with
''' optional up/down buttons on the right. Tapping the picture box opens a frmNumKey dialog, which
''' is given this control as its caller. The buttons step the value by one. After an OK dialog
''' result or a button press, PublishNewValue clamps Value to Minimum and Maximum and raises
''' ValueChanged. ResizeMe keeps the buttons square, gives the rest of the width to the picture box
''' and scales the value font to the control's height.
''' </summary>
Public Class usrNumUpDn_Touch

    Public Event ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    Private mCurrentValue As Single
    Private mMinimumValue As Single = 0
    Private mMaximumValue As Single = 100
    Private mPreviousValue As Single = 0
    Private mEditEnabled As Boolean = True
    Private mEngUnits As String = ""
    Private mParameterName As String = ""
    Private mDecimalPlaces As Integer
    Private MyFontValue As New Font("Microsoft Sans Serif", 12, FontStyle.Regular, GraphicsUnit.Point)
    Private MyFontUnits As New Font("Microsoft Sans Serif", 8, FontStyle.Regular, GraphicsUnit.Point)
    Private PopUp As frmNumKey
    Const X_MARGIN As Single = 4

    ''' <summary>
    ''' Setting Value repaints the control but does not clamp it or raise ValueChanged; only user
    ''' actions through PublishNewValue do that.
    ''' </summary>
    Public Property Value() As Single
        Get
            Return mCurrentValue
        End Get
        Set(ByVal NewValue As Single)
            mCurrentValue = NewValue
            PictureBox1.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Changing the bounds does not re-clamp the current value; the new limits apply at the next
    ''' publish.
    ''' </summary>
    Public Property Minimum() As Single
        Get
            Return mMinimumValue
        End Get
        Set(ByVal NewValue As Single)
            mMinimumValue = NewValue
        End Set
    End Property

    Public Property Maximum() As Single
        Get
            Return mMaximumValue
        End Get
        Set(ByVal NewValue As Single)
            mMaximumValue = NewValue
        End Set
    End Property

    Public Property EngUnits() As String
        Get
            Return mEngUnits
        End Get
        Set(ByVal NewValue As String)
            mEngUnits = NewValue
            PictureBox1.Refresh()
        End Set
    End Property

    Public Property ParameterName() As String
        Get
            Return mParameterName
        End Get
        Set(ByVal NewValue As String)
            mParameterName = NewValue
        End Set
    End Property

    Public Property DecimalPlaces() As Integer
        Get
            Return mDecimalPlaces
        End Get
        Set(ByVal NewValue As Integer)
            mDecimalPlaces = NewValue
            PictureBox1.Refresh()
        End Set
    End Property

    Public Property Show_UpDn_Buttons() As Boolean
        Get
            Return Btn_Dn.Visible
        End Get
        Set(ByVal ShowButtons As Boolean)
            Btn_Up.Visible = ShowButtons
            Btn_Dn.Visible = ShowButtons
            ResizeMe()
        End Set
    End Property

    ''' <summary>
    ''' When editing is off, both buttons are disabled, the MouseDown handler ignores taps, and the
    ''' background switches from white to transparent.
    ''' </summary>
    Public Property EditEnabled() As Boolean
        Get
            Return mEditEnabled
        End Get
        Set(ByVal RHS As Boolean)
            mEditEnabled = RHS
            Btn_Up.Enabled = mEditEnabled
            Btn_Dn.Enabled = mEditEnabled

            If mEditEnabled Then
                PictureBox1.BackColor = Color.White
            Else
                PictureBox1.BackColor = Color.FromKnownColor(KnownColor.Transparent)
            End If

            PictureBox1.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Clamps to Maximum first, then Minimum, so Minimum wins if the bounds cross; for example, 101
    ''' with a Maximum of 100 becomes 100. The event fires even when the value did not change.
    ''' </summary>
    Private Sub PublishNewValue()
        Value = Math.Min(Value, Maximum)
        Value = Math.Max(Value, Minimum)
        RaiseEvent ValueChanged(Me, EventArgs.Empty)
    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        If mEditEnabled Then
            mPreviousValue = Value
            PopUp = New frmNumKey
            PopUp.Owner = ParentForm
            PopUp.UpDn_Caller = Me
            ' Only an OK result publishes; whatever Value holds at that point is clamped and
            ' announced.
            If PopUp.ShowDialog = Windows.Forms.DialogResult.OK Then
                PublishNewValue()
            End If
            ' The dialog is disposed on every close, and a new one is created on the next tap.
            PopUp.Dispose()
            PictureBox1.Refresh()
        End If
    End Sub

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
        e.Graphics.PageUnit = GraphicsUnit.Pixel
        Dim yPos As Single
        Dim szValue As SizeF
        Dim szUnits As SizeF
        Dim Value2Display As String
        ' When the units contain °F, the stored value is passed through GlobalsCommon.C_to_F for
        ' display only, and mCurrentValue is left unchanged.
        If mEngUnits.Contains("°F") Then
            Value2Display = GlobalsCommon.C_to_F(mCurrentValue).ToString("F" + mDecimalPlaces.ToString)
        Else
            ' The format string is "F" followed by the decimal count, so 3.14159 with two places
            ' shows as "3.14".
            Value2Display = mCurrentValue.ToString("F" + mDecimalPlaces.ToString)
        End If
        szValue = e.Graphics.MeasureString(Value2Display, MyFontValue)
        szUnits = e.Graphics.MeasureString(mEngUnits, MyFontUnits)

        ' This is the vertical offset that centres the value text. For example,
        ' a 26-pixel box with 20-pixel text gives (26 - 20 - 2) / 2 = 2.
        yPos = (PictureBox1.Height - szValue.Height - 2) / 2

        e.Graphics.DrawString(Value2Display, MyFontValue, Brushes.Black, 0, yPos)

        If mEngUnits.Length > 0 Then
            ' Units are anchored at the bottom right: X_MARGIN pixels from the right edge and 8
            ' pixels above the bottom.
            e.Graphics.DrawString(mEngUnits, MyFontUnits, Brushes.Black, PictureBox1.Width - szUnits.Width - X_MARGIN, PictureBox1.Height - szUnits.Height - 8)
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Up.Click
        mPreviousValue = Value
        ' The step is always 1, whatever DecimalPlaces is. At Maximum 100, Up briefly gives 101
        ' before PublishNewValue clamps it back.
        Value += 1
        PublishNewValue()
    End Sub


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Dn.Click
        mPreviousValue = Value
        Value -= 1
        PublishNewValue()
    End Sub

    Private Sub usrNumUpDn_Touch_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ResizeMe()
    End Sub

    ''' <summary>
    ''' For a 200 by 40 control with buttons shown, each button is 40 by 40, Up sits at 120 and Down
    ''' at 160, and the picture box is 120 wide.
    ''' </summary>
    Private Sub ResizeMe()
        Dim szButtons As Size

        szButtons.Height = Me.Height
        szButtons.Width = Me.Height
        Btn_Up.Size = szButtons
        Btn_Dn.Size = szButtons

        PictureBox1.Size = Me.Size
        If Show_UpDn_Buttons Then
            Btn_Up.Left = Me.Width - Btn_Up.Width - Btn_Dn.Width
            Btn_Dn.Left = Me.Width - Btn_Dn.Width
            PictureBox1.Width = Me.Width - Btn_Up.Width - Btn_Dn.Width
        End If

        ' The old font is disposed before it is replaced, so each resize does not leak a GDI font.
        ' The new size is Height minus 8 pixels, so a 40-pixel control gets 32-pixel text.
        MyFontValue.Dispose()
        MyFontValue = New Font("Microsoft Sans Serif", Me.Height - 8.0F, FontStyle.Regular, GraphicsUnit.Pixel)
    End Sub


End Class
