''' <summary>
''' Numeric touch keypad dialog that edits a usrNumUpDn_Touch caller's value as text and writes it
''' back on save. UpDn_Caller must be set before the form is shown, since Shown and every conversion
''' read the caller's DecimalPlaces, limits and EngUnits. Key buttons edit the EditValue string and
''' repaint PictureBox1, whose Paint handler draws it. When EngUnits contains "°F", the text and
''' limits are in Fahrenheit while the caller holds Celsius. EditValue_as_Single both parses and
''' rewrites EditValue, so clamping and stepping also reformat the display.
''' </summary>
Public Class frmNumKey

    ''' <summary>
    ''' Text being edited and drawn; it may hold the culture's decimal separator or a leading minus,
    ''' or be empty after backspace.
    ''' </summary>
    Private EditValue As String
    Private MyFont As New Font("Arial", 30)

    Private mUpdn_Caller As usrNumUpDn_Touch

    Public WriteOnly Property UpDn_Caller() As usrNumUpDn_Touch
        Set(value As usrNumUpDn_Touch)
            mUpdn_Caller = value
            If Not IsNothing(mUpdn_Caller) Then
                If mUpdn_Caller.EngUnits.Contains("°F") Then
                    ' The value is formatted with the caller's DecimalPlaces, e.g. 2 places gives
                    ' format "F2" and 21.5 becomes "21.50".
                    EditValue = C_to_F(mUpdn_Caller.Value).ToString("F" & mUpdn_Caller.DecimalPlaces.ToString)
                Else
                    EditValue = mUpdn_Caller.Value.ToString("F" & mUpdn_Caller.DecimalPlaces.ToString)
                End If
                PictureBox1.Refresh()
            End If
        End Set
    End Property


    Private Sub AppendValue(ByVal Number As Integer)

        ' A lone "0" is replaced rather than extended, so pressing 5 after clear gives "5", not
        ' "05".
        If EditValue <> "0" Then
            EditValue += Number.ToString
        Else
            EditValue = Number.ToString
        End If
        PictureBox1.Refresh()
    End Sub

    Private Function CallerMinimum() As Single
        ' Limits are converted like the value so comparisons and labels share EditValue's units.
        If mUpdn_Caller.EngUnits.Contains("°F") Then
            Return C_to_F(mUpdn_Caller.Minimum)
        Else
            Return mUpdn_Caller.Minimum
        End If
    End Function

    Private Function CallerMaximum() As Single
        If mUpdn_Caller.EngUnits.Contains("°F") Then
            Return C_to_F(mUpdn_Caller.Maximum)
        Else
            Return mUpdn_Caller.Maximum
        End If
    End Function

    Private Sub frmNumKey_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        Dim NumFormat As String = "F" & mUpdn_Caller.DecimalPlaces.ToString
        ' Normalises the text set by UpDn_Caller before the limit labels are filled.
        EditValue_as_Single()
        LBL_Min.Text = CallerMinimum.ToString(NumFormat)
        LBL_Max.Text = CallerMaximum.ToString(NumFormat)
    End Sub
    Private Sub Button0_Click(sender As System.Object, e As System.EventArgs) Handles Button0.Click
        AppendValue(0)
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        AppendValue(1)
    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        AppendValue(2)
    End Sub

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        AppendValue(3)
    End Sub

    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        AppendValue(4)
    End Sub

    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        AppendValue(5)
    End Sub

    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        AppendValue(6)
    End Sub

    Private Sub Button7_Click(sender As System.Object, e As System.EventArgs) Handles Button7.Click
        AppendValue(7)
    End Sub

    Private Sub Button8_Click(sender As System.Object, e As System.EventArgs) Handles Button8.Click
        AppendValue(8)
    End Sub

    Private Sub Button9_Click(sender As System.Object, e As System.EventArgs) Handles Button9.Click
        AppendValue(9)
    End Sub

    Private Sub ButtonDec_Click(sender As System.Object, e As System.EventArgs) Handles ButtonDec.Click

        Dim decsep As String = My.Application.Culture.NumberFormat.NumberDecimalSeparator
        ' Only one separator is allowed; the culture's separator is used here and swapped for "."
        ' when parsing.
        If Not EditValue.Contains(decsep) Then
            EditValue += decsep
        End If
        PictureBox1.Refresh()
    End Sub

    Private Sub ButtonSign_Click(sender As System.Object, e As System.EventArgs) Handles ButtonSign.Click
        ' Toggles a leading minus sign.
        If Not EditValue.Contains("-") Then
            EditValue = "-" & EditValue
        Else
            EditValue = EditValue.Replace("-", "")
        End If

        PictureBox1.Refresh()

    End Sub

    Private Sub Button10_Click(sender As System.Object, e As System.EventArgs) Handles ButtonBS.Click
        ' An empty result later parses as 0.
        If EditValue.Length > 0 Then
            EditValue = EditValue.Remove(EditValue.Length - 1, 1)
        End If
        PictureBox1.Refresh()
    End Sub

    Private Sub Button11_Click(sender As System.Object, e As System.EventArgs) Handles ButtonC.Click
        EditValue = "0"
        PictureBox1.Refresh()
    End Sub

    Private Sub Button12_Click(sender As System.Object, e As System.EventArgs) Handles ButtonSave.Click
        ' Clamping happens in display units before any conversion back to Celsius.
        CheckMinimumMaximum()
        If mUpdn_Caller.EngUnits.Contains("°F") Then
            mUpdn_Caller.Value = F_to_C(EditValue_as_Single)
        Else
            mUpdn_Caller.Value = EditValue_as_Single()
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Button13_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Function EditValue_as_Single() As Single
        Dim NumFormat As String = "F" & mUpdn_Caller.DecimalPlaces.ToString
        Dim Evaluated_EditValue As Single
        Try
            ' Val only reads "." as the decimal point and stops at the first character it cannot
            ' read; e.g. "12,34" in a comma culture with one decimal place becomes 12.34, rounded
            ' to 12.3.
            Evaluated_EditValue = Math.Round(Val(EditValue.Replace(My.Application.Culture.NumberFormat.NumberDecimalSeparator, ".")), mUpdn_Caller.DecimalPlaces)
        Catch ex As Exception
            Evaluated_EditValue = CallerMinimum()
        End Try
        ' Whole numbers are shown without decimals, e.g. 5.0 becomes "5", so later digits extend
        ' the integer part.
        If Evaluated_EditValue = Math.Floor(Evaluated_EditValue) Then
            EditValue = Evaluated_EditValue.ToString("F0")
        Else
            EditValue = Evaluated_EditValue.ToString(NumFormat)
        End If
        Return Evaluated_EditValue
    End Function

    Private Sub PictureBox1_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        e.Graphics.DrawString(EditValue, MyFont, Brushes.Black, 0, 0)
    End Sub

    Private Sub ButtonPlus_Click(sender As System.Object, e As System.EventArgs) Handles ButtonPlus.Click
        ' The stepped value is capped at the maximum and implicitly converted to text;
        ' CheckMinimumMaximum then reformats it.
        EditValue = Math.Min(EditValue_as_Single() + 1.0, CallerMaximum)
        CheckMinimumMaximum()
        PictureBox1.Refresh()

    End Sub

    Private Sub ButtonMinus_Click(sender As System.Object, e As System.EventArgs) Handles ButtonMinus.Click
        ' Same as the plus step, floored at the minimum.
        EditValue = Math.Max(EditValue_as_Single() - 1.0, CallerMinimum)
        CheckMinimumMaximum()
        PictureBox1.Refresh()
    End Sub

    Private Sub CheckMinimumMaximum()
        ' Each call re-parses the text; the maximum is applied before the minimum, so e.g. limits
        ' 0 to 100 turn "150" into "100".
        EditValue = Math.Min(EditValue_as_Single(), CallerMaximum())
        EditValue = Math.Max(EditValue_as_Single(), CallerMinimum())
    End Sub

End Class
