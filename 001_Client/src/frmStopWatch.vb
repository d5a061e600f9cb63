Option Strict On
''' <summary>
''' A stopwatch beside the roaster panel. The panel keeps one instance and shows it again, so
''' closing only hides it and the time runs on.
''' </summary>
Public Class frmStopWatch
    Private Watch As New Stopwatch

    Private Sub BT_Start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Start.Click
        Watch.Start()
    End Sub

    Private Sub BT_Stop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Stop.Click
        Watch.Stop()
        ShowElapsed()
    End Sub

    Private Sub BT_Reset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Reset.Click
        Watch.Reset()
        ShowElapsed()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ShowElapsed()
    End Sub

    Private Sub ShowElapsed()
        LB_Elapsed.Text = Watch.Elapsed.ToString("hh\:mm\:ss\.f")
    End Sub

    Private Sub frmStopWatch_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

End Class
