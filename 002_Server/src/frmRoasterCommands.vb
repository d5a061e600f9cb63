''' <summary>
''' The Simulation window: it shows the roaster command last received from the Client and sends
''' the command number picked here to the Client (SimulationCurve puts it on tag 77 once).
''' </summary>
Public Class frmRoasterCommands
    Inherits Form

    Public SendToClient As Boolean
    Private mRoasterCommand As Integer
    Friend Label_Command As New Label With {.Text = "Roaster command: 0", .Location = New Point(12, 14), .AutoSize = True}
    Friend NumericUpDown1 As New NumericUpDown With {.Maximum = 32767, .Location = New Point(12, 44)}
    Friend WithEvents Button_Send As New Button With {.Text = "Send to client", .Location = New Point(140, 42), .Width = 110}

    Public Sub New()
        Text = "Roaster commands"
        ClientSize = New Size(264, 80)
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
        Controls.AddRange(New Control() {Label_Command, NumericUpDown1, Button_Send})
    End Sub

    Public Property RoasterCommandAsInteger() As Integer
        Get
            Return mRoasterCommand
        End Get
        Set(ByVal value As Integer)
            mRoasterCommand = value
            Label_Command.Text = "Roaster command: " & value
        End Set
    End Property

    Private Sub Button_Send_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_Send.Click
        RoasterCommandAsInteger = CInt(NumericUpDown1.Value)
        SendToClient = True
    End Sub
End Class
