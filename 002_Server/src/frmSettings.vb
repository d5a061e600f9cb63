''' <summary>
''' Extra > Settings: the log interval in seconds, the maximum log size in MB and the realtime
''' server port. frmMain fills the fields, shows the dialog and reads them back on OK.
''' </summary>
Public Class frmSettings
    Inherits Form

    Friend NumericUpDown1 As New NumericUpDown With {.Minimum = 0.1D, .Maximum = 3600, .DecimalPlaces = 1, .Location = New Point(160, 12)}
    Friend NumericUpDown2 As New NumericUpDown With {.Maximum = 100000, .DecimalPlaces = 1, .Location = New Point(160, 40)}
    Friend TextBox5 As New TextBox With {.Location = New Point(160, 68), .Width = 120}
    Friend Button_OK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(80, 104)}
    Friend Button_Cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(170, 104)}

    Public Sub New()
        Text = "Settings"
        ClientSize = New Size(296, 140)
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        Controls.Add(New Label With {.Text = "Log interval (s)", .Location = New Point(12, 14), .AutoSize = True})
        Controls.Add(New Label With {.Text = "Max. log size (MB)", .Location = New Point(12, 42), .AutoSize = True})
        Controls.Add(New Label With {.Text = "Realtime server port", .Location = New Point(12, 70), .AutoSize = True})
        Controls.AddRange(New Control() {NumericUpDown1, NumericUpDown2, TextBox5, Button_OK, Button_Cancel})
        AcceptButton = Button_OK
        CancelButton = Button_Cancel
    End Sub
End Class
