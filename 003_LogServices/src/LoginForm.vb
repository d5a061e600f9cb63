''' <summary>
''' Asks for a password and raises the access level to the highest level whose password it is.
''' </summary>
Public Class LoginForm
    Inherits Form

    Public RequiredPassword() As String
    Public Event AccessLevelChanged(ByVal NewAccessLevel As Integer)
    Private mAccessLevel As tAccessLevel = tAccessLevel.none
    Friend WithEvents TextBox_Password As New TextBox With {.UseSystemPasswordChar = True, .Location = New Point(12, 12), .Width = 200}
    Friend WithEvents Button_OK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(12, 44)}
    Friend WithEvents Button_Cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(137, 44)}

    Public Sub New(ByVal NrOfLevels As Integer)
        ReDim RequiredPassword(NrOfLevels - 1)
        Text = "Login"
        ClientSize = New Size(224, 80)
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        Controls.AddRange(New Control() {TextBox_Password, Button_OK, Button_Cancel})
        AcceptButton = Button_OK
        CancelButton = Button_Cancel
    End Sub

    Public Property CurrentAccessLevel() As tAccessLevel
        Get
            Return mAccessLevel
        End Get
        Set(ByVal value As tAccessLevel)
            If value <> mAccessLevel Then
                mAccessLevel = value
                RaiseEvent AccessLevelChanged(value)
            End If
        End Set
    End Property

    Private Sub Button_OK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_OK.Click
        For Level As Integer = RequiredPassword.Length - 1 To 0 Step -1
            If Not String.IsNullOrEmpty(RequiredPassword(Level)) And TextBox_Password.Text = RequiredPassword(Level) Then
                CurrentAccessLevel = Level
                TextBox_Password.Clear()
                Exit Sub
            End If
        Next
        TextBox_Password.Clear()
        MsgBox("Wrong password", MsgBoxStyle.Exclamation)
    End Sub
End Class
