Option Strict On
Public Class frmActualTemp_Large
    ''' <summary>
    ''' The owner sets these display texts. Assigning them does not repaint anything, so new values
    ''' appear only on the next paint of PictureBox1, for example after a resize.
    ''' </summary>
    Public tSet As String
    Public tAirAct As String
    Public tBeanAct As String
    Public tBeanRoR As String
    Public tTimeRemain As String

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        Dim lineheight As Integer
        Dim ypos As Integer
        Dim iconheight As Integer
        Dim Font1 As System.Drawing.Font
        ' The layout splits the height into five gaps of one twentieth each plus four equal icon
        ' rows. A height of 400 gives lineheight 20, iconheight (400 - 100) / 4 = 75 and a font
        ' size of 48.75.
        lineheight = CInt(PictureBox1.Height / 20)
        iconheight = CInt((PictureBox1.Height - (lineheight * 5)) / 4)
        ' The height must give an iconheight above zero, because Font rejects a size of zero or
        ' less.
        Font1 = New Drawing.Font("Arial", CSng(iconheight * 0.65))

        'Starttemperature
        ypos = lineheight
        e.Graphics.DrawImage(My.Resources.icon_tempature_45_set, lineheight, ypos, iconheight, iconheight)
        e.Graphics.DrawString(tSet, Font1, System.Drawing.Brushes.Black, _
                              (lineheight + iconheight + lineheight), ypos)

        ' Each row moves down by one gap plus one icon, so with the numbers above the rows start
        ' at 20, 115, 210 and 305. Text starts two gaps plus one icon from the left, at 115.
        ypos = ypos + (lineheight + iconheight)
        e.Graphics.DrawImage(My.Resources.icon_air_25x25, lineheight, ypos, iconheight, iconheight)
        e.Graphics.DrawString(tAirAct, Font1, System.Drawing.Brushes.Black, _
                              (lineheight + iconheight + lineheight), ypos)

        ypos = ypos + (lineheight + iconheight)
        e.Graphics.DrawImage(My.Resources.icon_bean_25x25, lineheight, ypos, iconheight, iconheight)
        e.Graphics.DrawString(tBeanAct, Font1, System.Drawing.Brushes.Black, _
                              (lineheight + iconheight + lineheight), ypos)

        ' Rate of rise shares the bean row instead of taking a new row. Its icon sits lineheight
        ' plus four icon widths in (320 in the example), and its text starts one gap beyond a
        ' fifth icon width (415).
        e.Graphics.DrawImage(My.Resources.icon_ror, lineheight + (iconheight * 4), ypos, iconheight, iconheight)
        e.Graphics.DrawString(tBeanRoR, Font1, System.Drawing.Brushes.Black, _
                              (lineheight + (iconheight * 5) + lineheight), ypos)

        ypos = ypos + (lineheight + iconheight)
        e.Graphics.DrawImage(My.Resources.icon_finish_25x25, lineheight, ypos, iconheight, iconheight)
        e.Graphics.DrawString(tTimeRemain, Font1, System.Drawing.Brushes.Black, _
                              (lineheight + iconheight + lineheight), ypos)
        ' The font is disposed here because a new Font is created on every paint.
        Font1.Dispose()
    End Sub

    Private Sub frmActualTemp_Large_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only a close by the user is turned into a hide, which keeps the instance and its values
        ' for reuse. Closes for other reasons, such as application exit, proceed normally.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

    Private Sub frmActualTemp_Large_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Refresh repaints immediately, so the layout recalculated from the new height is shown at
        ' once.
        PictureBox1.Refresh()
    End Sub

End Class
