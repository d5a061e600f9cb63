''' <summary>
''' User control listing trend pens with checkboxes, plus per-pen colour, thickness and dash-style
''' tables matched by pen index. Resizing fits the list and its columns to the control. Checking or
''' unchecking a row raises PenSelection with the row index and the pen number read from that row.
''' Unchecking the last checked row is refused.
''' </summary>
Public Class usrTrendPenPanel

    ''' <summary>
    ''' Colours at indices 11–14 repeat indices 0–3; PenDashStyles gives those four Dot, which tells
    ''' the pens apart.
    ''' </summary>
    Public Shared PenColors() As Color = {Color.FromArgb(0, 93, 174), Color.Red, Color.Black, Color.FromArgb(168, 100, 168), Color.Orange, Color.HotPink, Color.Blue, Color.Brown, Color.Green, Color.FromArgb(0, 89, 82), Color.Crimson, Color.FromArgb(0, 93, 174), Color.Red, Color.Black, Color.FromArgb(168, 100, 168), Color.SaddleBrown, Color.FromArgb(161, 3, 3), Color.MediumAquamarine, Color.Orchid, Color.Snow, Color.MidnightBlue, Color.Turquoise, Color.Yellow}

    Public PenThicknesses() As Integer = {3, 2, 3, 3, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 3, 1, 1, 1, 1, 1, 1}
    Public PenDashStyles() As Drawing.Drawing2D.DashStyle = {Drawing2D.DashStyle.Solid, Drawing2D.DashStyle.Solid, Drawing2D.DashStyle.Solid, Drawing2D.DashStyle.Solid, Drawing2D.DashStyle.Solid, Drawing2D.DashStyle.Solid, Drawing2D.DashStyle.Solid, Drawing2D.DashStyle.Solid, Drawing2D.DashStyle.Solid, Drawing2D.DashStyle.Solid, Drawing2D.DashStyle.Solid, Drawing2D.DashStyle.Dot, Drawing2D.DashStyle.Dot, Drawing2D.DashStyle.Dot, Drawing2D.DashStyle.Dot, Drawing2D.DashStyle.Solid, Drawing2D.DashStyle.Solid, Drawing2D.DashStyle.Solid, Drawing2D.DashStyle.Solid, Drawing2D.DashStyle.Solid, Drawing2D.DashStyle.Solid, Drawing2D.DashStyle.Solid}

    Public Event PenSelection(ByVal Index As Integer, ByVal ID As Integer, ByVal Checked As Boolean)
    Private Sub usrTrendPenPanel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ResizeControl()
    End Sub

    Private Sub ResizeControl()
        ' Keeps 18 pixels of the control's height free below the list.
        LB_Pens.Height = Me.Height - 18
        LB_Pens.Width = Me.Width
        If True Then
            LB_Pens.Columns(1).Width = 50
        Else
            LB_Pens.Columns(1).Width = 0
        End If

        ' Column 0 takes the remaining width, e.g. a 300-pixel list gives 300 - 50 - 4 = 246.
        LB_Pens.Columns(0).Width = LB_Pens.Width - LB_Pens.Columns(1).Width - 4

    End Sub

    Private Sub LB_Pens_ItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs) Handles LB_Pens.ItemCheck
        Try
            ' A non-numeric third-column text throws here, and the empty Catch drops the event.
            Dim PenNumber As Integer = LB_Pens.Items(e.Index).SubItems(2).Text
            If e.NewValue = CheckState.Checked Then
                RaiseEvent PenSelection(e.Index, PenNumber, True)
            ElseIf e.NewValue = CheckState.Unchecked Then
                ' During ItemCheck the row still counts as checked, so more than one means another
                ' pen stays checked.
                If LB_Pens.CheckedItems.Count > 1 Then
                    RaiseEvent PenSelection(e.Index, PenNumber, False)
                Else
                    ' Restoring the current value cancels the uncheck, so the last checked pen
                    ' cannot be cleared by the user.
                    e.NewValue = e.CurrentValue
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub
End Class
