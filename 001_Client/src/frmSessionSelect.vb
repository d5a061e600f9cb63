' Lets the user pick a time window, either by choosing a recorded session from the sessions table
' or by setting an end time on the picker and a zoom length. Load fills the session list and the
' zoom entries, then selects the 1-hour entry. time_end follows the picker, but only while the
' user has it focused, or the chosen session's end. time_start is the picker time minus the zoom
' minutes, or the session's start. The DateSelectingBusy flag, set on Enter and cleared on Leave,
' keeps user edits of the picker apart from programmatic ones, and the caller reads both times
' after DialogResult is set.
Imports System.Data.SQLite

Public Class frmSessionSelect

    Public time_start As Date
    Public time_end As Date
    Private DateSelectingBusy As Boolean

    Private Sub frmSessionSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitListbox()
        InitComboBox()
        Me.PickerTime = Now
        time_end = Now
        ' Index 2 is the 60-minute entry; selecting it fires CB_Zoom_SelectedIndexChanged, so
        ' time_start starts one hour before the picker time.
        CB_Zoom.SelectedIndex = 2
    End Sub

    Private Sub InitComboBox()
        CB_Zoom.Items.Clear()
        ' The first argument comes back as ID and is used as minutes when time_start is computed,
        ' so the order of these entries fixes what index 2 means.
        CB_Zoom.Items.Add(New LogServices.Controls.clsComboBoxItem(10, "10 " & My.Resources.Strings.STR_MINUTES))
        CB_Zoom.Items.Add(New LogServices.Controls.clsComboBoxItem(30, "30 " & My.Resources.Strings.STR_MINUTES))
        CB_Zoom.Items.Add(New LogServices.Controls.clsComboBoxItem(60, "1 " & My.Resources.Strings.STR_HOURS))
        CB_Zoom.Items.Add(New LogServices.Controls.clsComboBoxItem(240, "4 " & My.Resources.Strings.STR_HOURS))
        CB_Zoom.Items.Add(New LogServices.Controls.clsComboBoxItem(480, "8 " & My.Resources.Strings.STR_HOURS))
        CB_Zoom.Items.Add(New LogServices.Controls.clsComboBoxItem(960, "16 " & My.Resources.Strings.STR_HOURS))
        CB_Zoom.Items.Add(New LogServices.Controls.clsComboBoxItem(1440, "24 " & My.Resources.Strings.STR_HOURS))
    End Sub

    Private Sub InitListbox()

        Dim item As ListViewItem

        '-- Liste leeren:
        ListView1.Items.Clear()

        '-- Sitzungen auslesen:
        DbCommand1.CommandText = "SELECT session_seq,time_start,time_end,recipe_name FROM sessions WHERE device_id = " & Device_ID_Foreground.ToString & " ORDER BY time_start DESC"
        ' Rows arrive newest session first, limited to the foreground device.
        DbReader1 = DbCommand1.ExecuteReader

        '-- Einträge auflisten:
        Do While DbReader1.Read
            item = New ListViewItem
            Dim t1 As New LogServices.clsSortableTime(#1/1/1980#, ""), t2 As New LogServices.clsSortableTime(#1/1/1980#, "")
            '-- aktuelle DB-Zeile parsen:
            t1.TS = CStr(DbReader1.GetInt64(1))
            t2.TS = CStr(DbReader1.GetInt64(2))
            '-- Items hinzufügen (Sollte jetzt sortierbar sein):
            item.Text = t1.DT.ToString
            ' An end whose DT equals the 1/1/1980 default is shown as n.a.
            If t2.DT <> #1/1/1980# Then
                item.SubItems.Add(t2.DT.ToString)
            Else
                item.SubItems.Add("n.a.")
            End If
            item.SubItems.Add(DbReader1.GetString(3))
            '-- Hidden items (für Suche):
            item.SubItems.Add(CStr(DbReader1.GetInt32(0)))
            item.SubItems.Add(t1.TS)
            item.SubItems.Add(t2.TS)
            ListView1.Items.Add(item)
        Loop
        DbReader1.Close()

    End Sub

    Public WriteOnly Property PickerTime() As Date
        Set(ByVal value As Date)
            '-- Wert nur Setzen, wenn Anwender gerade keine Auswahl trifft:
            If Not DateSelectingBusy Then
                ' Skipping the write while busy keeps a value the user is still editing from being
                ' overwritten.
                Me.DateTimePicker1.Value = value
            End If
        End Set
    End Property

    Public WriteOnly Property ZoomHours_Display() As Single
        '-- Zeitdauer des Zeitfensters in ComboBox darstellen:
        Set(ByVal value As Single)
            ' For example, 1.5 gives "1h 30m 0s" and 30 gives "1d 6h 0m 0s".
            Dim ts As TimeSpan = TimeSpan.FromHours(value)
            If ts.Days > 0 Then
                CB_Zoom.Text = ts.Days.ToString & "d " & ts.Hours.ToString & "h " & ts.Minutes.ToString & "m " & ts.Seconds.ToString & "s"
            ElseIf ts.Hours > 0 Then
                CB_Zoom.Text = ts.Hours.ToString & "h " & ts.Minutes.ToString & "m " & ts.Seconds.ToString & "s"
            ElseIf ts.Minutes > 0 Then
                CB_Zoom.Text = ts.Minutes.ToString & "m " & ts.Seconds.ToString & "s"
            Else
                CB_Zoom.Text = ts.Seconds.ToString & "s"
            End If
        End Set
    End Property

    Private Sub CB_Zoom_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB_Zoom.SelectedIndexChanged
        If CB_Zoom.SelectedIndex >= 0 Then
            ' For example, a picker time of 12:00 with the 240 entry gives a time_start of 08:00;
            ' time_end is not touched here.
            time_start = DateTimePicker1.Value.Subtract(New TimeSpan(0, CType(CB_Zoom.SelectedItem, LogServices.Controls.clsComboBoxItem).ID, 0))
        End If
    End Sub

    Private Sub DateTimePicker1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged
        '-- Selektierte Zeit nur auswerten, wenn Anwender die Auswahl auf dem DateTimePicker vornimmt:
        If Me.DateSelectingBusy Then
            ' Clamping keeps the end of the window from lying in the future.
            If DateTimePicker1.Value > Now Then DateTimePicker1.Value = Now
            time_end = DateTimePicker1.Value
            ' If index 2 is already selected, no event fires and time_start is not updated here;
            ' Btn_OK_Click recomputes it in any case.
            CB_Zoom.SelectedIndex = 2
        End If
    End Sub

    Private Sub DateTimePicker1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker1.Enter
        '-- Anwender nimmt die Auswahl auf dem DateTimePicker vor:
        Me.DateSelectingBusy = True
    End Sub

    Private Sub DateTimePicker1_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker1.Leave
        '-- Anwender hat die Auwahl auf dem DateTimePicker abgeschlossen:
        Me.DateSelectingBusy = False
    End Sub

    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        ' After a session is picked the index is -1, so the session's own start is kept.
        If CB_Zoom.SelectedIndex <> -1 Then
            time_start = DateTimePicker1.Value.Subtract(New TimeSpan(0, CType(CB_Zoom.SelectedItem, LogServices.Controls.clsComboBoxItem).ID, 0))
        End If
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ListView1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView1.SelectedIndexChanged

        Dim t1 As New LogServices.clsSortableTime(#1/1/1980#, ""), t2 As New LogServices.clsSortableTime(#1/1/1980#, "")

        '-- TimeStamp der Startzeit aus verstecktem Item lesen:
        t1.TS = ListView1.FocusedItem.SubItems(4).Text
        '-- TimeStamp der Endzeit aus verstecktem Item lesen:
        t2.TS = ListView1.FocusedItem.SubItems(5).Text

        '-- Zeitranges setzen:
        time_start = t1.DT
        time_end = t2.DT
        ' This is ignored while the picker has focus.
        PickerTime = time_end
        ' An index of -1 is skipped by CB_Zoom_SelectedIndexChanged, so time_start stays at the
        ' session start.
        CB_Zoom.SelectedIndex = -1
        ' For example, a session from 10:00 to 12:15 shows "2h 15m 0s".
        ZoomHours_Display = CSng(time_end.Subtract(time_start).TotalHours)

    End Sub

End Class
