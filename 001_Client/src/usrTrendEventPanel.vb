Option Strict On

Public Class usrTrendEventPanel
#Region "Delcarations"

    Public Event EventSelected(ByVal Timestamp As Date)

#End Region

#Region "Form Events (Event Viewer)"

    Private Sub usrTrendEventPanel_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim wid As Integer = Me.Width

        ListView1.Columns(0).Width = 0
        ListView1.Columns(1).Width = 0
        ' Only the third and fifth columns stay visible, sharing the width less 40; a 440-wide
        ' panel gives 200 each.
        ListView1.Columns(2).Width = CType((Wid - 40) / 2, Integer)
        ListView1.Columns(3).Width = 0
        ListView1.Columns(4).Width = CType((Wid - 40) / 2, Integer)

    End Sub

#End Region

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        ' Each item needs a sixth subitem holding date text for CDate. A list cleared or refilled
        ' has no focused item.
        If ListView1.FocusedItem Is Nothing Then Exit Sub
        RaiseEvent EventSelected(CDate(ListView1.FocusedItem.SubItems.Item(5).Text))
    End Sub

End Class
