Imports LogServices.Controls

''' <summary>
''' The labels dialog of the process layout: adds a label for a trenddef id, with its indicator id
''' and prefix flag, or removes one. It works on a copy of the list, so Cancel leaves the caller's
''' list as it was.
''' </summary>
Public Class frmLabelInsert
    Private mTempLabels As New ArrayList

    Public Property TempLabels() As ArrayList
        Get
            Return mTempLabels
        End Get
        Set(ByVal value As ArrayList)
            mTempLabels = New ArrayList(value)
        End Set
    End Property

    Private Sub frmLabelInsert_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CB_Trend.Items.Clear()
        If DbConnectionOpen Then
            DbCommand1.CommandText = "SELECT id,trend_desc FROM trenddef"
            DbReader1 = DbCommand1.ExecuteReader
            Do While DbReader1.Read
                CB_Trend.Items.Add(New clsComboBoxItem(DbReader1.GetInt32(0), DbReader1.GetInt32(0) & ": " & DbReader1.GetString(1)))
            Loop
            DbReader1.Close()
        End If
        If CB_Trend.Items.Count > 0 Then CB_Trend.SelectedIndex = 0
        NUD_Indicator.Value = mTempLabels.Count + 1
        ShowLabels()
    End Sub

    Private Sub ShowLabels()
        LB_Labels.Items.Clear()
        For Each TempLabelDef As clsTempIndicator In mTempLabels
            LB_Labels.Items.Add("[" & TempLabelDef.Indicator_ID & "] {" & TempLabelDef.Measurement_ID & "} " & If(TempLabelDef.ShowPrefix, "prefix", ""))
        Next
    End Sub

    Private Sub BT_Add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Add.Click
        If CB_Trend.SelectedItem Is Nothing Then Exit Sub
        Dim TempIndicator As New clsTempIndicator
        TempIndicator.Measurement_ID = CType(CB_Trend.SelectedItem, clsComboBoxItem).ID
        TempIndicator.Indicator_ID = CInt(NUD_Indicator.Value)
        TempIndicator.ShowPrefix = CHK_Prefix.Checked
        ' The dialog is open only in edit mode, so the new label can be dragged at once. It starts
        ' in the top left corner of the picture.
        TempIndicator.EditMode = True
        TempIndicator.Zone = ZoneId.A
        mTempLabels.Add(TempIndicator)
        ShowLabels()
    End Sub

    Private Sub BT_Remove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Remove.Click
        If LB_Labels.SelectedIndex >= 0 Then
            mTempLabels.RemoveAt(LB_Labels.SelectedIndex)
            ShowLabels()
        End If
    End Sub

End Class
