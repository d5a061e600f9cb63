''' <summary>
''' Info > About: the program's name and version.
''' </summary>
Public Class frmAbout
    Inherits Form

    Friend Btn_Ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(150, 60)}

    Public Sub New()
        Text = "About"
        ClientSize = New Size(380, 96)
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        Controls.Add(New Label With {.Text = "Data Server / Logger" & vbNewLine & "Version " & Application.ProductVersion, .Location = New Point(12, 12), .AutoSize = True})
        Controls.Add(Btn_Ok)
        AcceptButton = Btn_Ok
    End Sub
End Class
