' A user control that draws movable value indicators over a background image. It refreshes their
' text and colour from live measurement data on a timer. Indicator positions are kept as fractions
' of the picture size in a text layout file. Each indicator's label prefix comes from the trenddef
' table. colTempLabels is the list that loading, drawing, mouse handling, saving and live updates
' all work on. CurMouseLoc is set on mouse move and read both by mouse down, to raise ZoneClick,
' and by the timer update, to highlight indicators.
Imports System.Drawing.Drawing2D
Imports GlobalsCommon
Imports LogServices.RealtimeData

Public Class usrProcessLayout

    Event CloseClick()
    Event ZoneClick(ByVal ZoneNr As ZoneId)
    ''' <summary>
    ''' ShiftHold is the Shift key state at the moment of the mouse down that raised the event.
    ''' </summary>
    Event TagClick(ByVal MeasurementID As Integer, ByVal ShiftHold As Boolean)

    ''' <summary>
    ''' Passed unchanged to every live-value job that TemperatureLabelsUpdate starts.
    ''' </summary>
    Public OpcResource As String
    Public Enable_Editmode As Boolean
    ''' <summary>
    ''' When False, every indicator shows its prefix followed by "??" instead of a value, but its
    ''' colour is still worked out from the returned numbers.
    ''' </summary>
    Public Device_is_Online As Boolean

    Private colTempLabels As New ArrayList
    ''' <summary>
    ''' Registered once in RealtimeClient.JobList in the constructor and reused for every timer
    ''' tick.
    ''' </summary>
    Private RJ_Lay As RemoteJob
    Private CurMouseLoc As ZoneId

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        RJ_Lay = New RemoteJob
        RealtimeClient.JobList.Add(RJ_Lay)

    End Sub

    Private Function LayoutFileName() As String

        ' Callers append ".txt", so the layout file read and written is Oven.lay.txt under
        ' ImagesPath.
        LayoutFileName = ImagesPath & "\\"
        LayoutFileName &= "Oven.lay"

    End Function

    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)

        ' Loading runs only when the control becomes visible while RunMode and DbConnectionOpen
        ' are both set, yet the timer below follows Visible alone.
        If Visible And RunMode And DbConnectionOpen Then

            Try
                ' A missing or unreadable background only shows a message; indicators are still
                ' loaded.
                PictureBox1.Image = Image.FromStream(IO.File.OpenRead(ImagesPath & "\\" & "ClientBackground.bmp"))
            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.Exclamation)
            End Try

            ' Order matters: the list must be filled before positions are scaled to the picture
            ' and before prefixes are matched to measurement IDs.
            LoadLocations()
            RelocateTempLabels()
            RetrieveLabelDescriptions()
        End If

        Timer1.Enabled = Visible

    End Sub

    Private Sub LoadLocations()

        Try
            Dim F As Integer

            F = FreeFile()

            colTempLabels.Clear()

            ' Each line holds x;y;indicator ID;measurement ID;show-prefix, with x and y as
            ' fractions times 10000, so "2500;7500;..." places the indicator a quarter across and
            ' three quarters down.
            FileOpen(F, LayoutFileName & ".txt", OpenMode.Input, OpenAccess.Read)

            Do While Not EOF(F)

                Dim ReadLine As String = ""

                'Read a line
                Input(F, ReadLine)

                Dim TempIndicator As New clsTempIndicator

                TempIndicator.RelLocation.X = CSng(CDbl(ReadLine.Split(";"c)(0)) / 10000)
                TempIndicator.RelLocation.Y = CSng(CDbl(ReadLine.Split(";"c)(1)) / 10000)

                TempIndicator.Indicator_ID = CInt(ReadLine.Split(";"c)(2))
                TempIndicator.Measurement_ID = CInt(ReadLine.Split(";"c)(3))
                ' Matches the "True" or "False" text that SaveLocations writes from
                ' ShowPrefix.ToString.
                TempIndicator.ShowPrefix = ReadLine.Split(";"c)(4).StartsWith(True.ToString)

                TempIndicator.EditMode = False
                ' Every indicator loaded here gets zone A, so TemperatureLabelsUpdate paints it
                ' yellow while the pointer is over zone A, B, H or J.
                TempIndicator.Zone = ZoneId.A

                colTempLabels.Add(TempIndicator)

            Loop

            FileClose(F)

        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.ToString)
        End Try

    End Sub

    Private Sub SaveLocations()
        Dim F As Integer

        F = FreeFile()
        FileOpen(F, LayoutFileName & ".txt", OpenMode.Output, OpenAccess.Write)

        For Each TempLabelDef As clsTempIndicator In colTempLabels

            'Write a line
            WriteLine(F, (CType(TempLabelDef.RelLocation.X * 10000, Long)) & ";" & _
                         (CType(TempLabelDef.RelLocation.Y * 10000, Long)) & ";" & _
                         TempLabelDef.Indicator_ID.ToString & ";" & _
                         TempLabelDef.Measurement_ID.ToString & ";" & _
                         (TempLabelDef.ShowPrefix.ToString) & ";")

        Next

        FileClose(F)

    End Sub

    Private Sub usrProcessLayout_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        'Resize verhoudingsgewijs
        PictureBox1.Left = 0
        PictureBox1.Top = 0
        ' The picture box always fills the control, so indicator positions are rescaled against
        ' the new picture size right after.
        PictureBox1.Width = Width
        PictureBox1.Height = Height

        RelocateTempLabels()

    End Sub

    Private Sub RelocateTempLabels()
        For Each TempLabelDef As clsTempIndicator In colTempLabels
            TempLabelDef.LoadRelativeLocation(PictureBox1.Width, PictureBox1.Height)
        Next
    End Sub

    Private Sub RetrieveLabelDescriptions()

        DbCommand1.CommandText = "SELECT id,trend_desc FROM trenddef"
        DbReader1 = DbCommand1.ExecuteReader

        'Temperatuurlabels op oven
        While DbReader1.Read

            For Each TempLabelDef As clsTempIndicator In colTempLabels

                ' Only the first indicator with a matching measurement ID gets the description; a
                ' second indicator sharing that ID keeps its earlier PrefixText, as does any
                ' indicator with no matching row.
                If TempLabelDef.Measurement_ID = DbReader1.GetInt32(0) Then

                    If TempLabelDef.ShowPrefix Then
                        ' The line break puts the description above the value, because
                        ' IndicatorText is built as prefix plus value.
                        TempLabelDef.PrefixText = DbReader1.GetString(1) & vbCrLf
                    Else
                        TempLabelDef.PrefixText = ""
                    End If

                    Exit For

                End If

            Next

        End While
        DbReader1.Close()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RaiseEvent CloseClick()
    End Sub

    Private Function GetLocation(ByVal Element As ZoneId) As Rectangle

        Dim MaxImageWidth As Single = CType(PictureBox1.Height * 0.4, Single)
        Dim MaxImageHeight As Single = CType(MaxImageWidth * 0.85, Single)
        Dim MinImageHeight As Single = CType(MaxImageHeight * 0.7, Single)

        Dim LeftTop As PointF

        LeftTop.X = (PictureBox1.Width - MaxImageWidth) / 2
        LeftTop.Y = CType(PictureBox1.Height - MaxImageWidth - (PictureBox1.Height * 0.1), Single)

    End Function

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
        Handles PictureBox1.Paint

        For Each TempLabelDef As clsTempIndicator In colTempLabels
            TempLabelDef.DrawIndicator(e.Graphics)
        Next

    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles PictureBox1.MouseMove

        Dim RefreshImage As Boolean
        Dim OldMouseLoc As ZoneId = CurMouseLoc

        Cursor.Current = Cursors.Default
        ' Reset before hit-testing so that a pointer outside every zone leaves CurMouseLoc at
        ' None.
        CurMouseLoc = ZoneId.None

        For ZoneNr As ZoneId = ZoneId.A To ZoneId.H

            If GetLocation(ZoneNr).Contains(e.X, e.Y) Then
                CurMouseLoc = ZoneNr
                Cursor.Current = Cursors.Hand
                Exit For
            End If
        Next
        ' Zone J is tested after A to H and overrides any of them it overlaps.
        If GetLocation(ZoneId.J).Contains(e.X, e.Y) Then
            CurMouseLoc = ZoneId.J
            Cursor.Current = Cursors.Hand
        End If

        ' Repainting only on a zone change or during a drag avoids redrawing on every mouse move.
        If CurMouseLoc <> OldMouseLoc Then
            RefreshImage = True
        End If

        For Each TempLabelDef As clsTempIndicator In colTempLabels
            TempLabelDef.MouseMove(e)
            If TempLabelDef.RegionClicked(e) Then
                Cursor.Current = Cursors.Hand
            End If
            If TempLabelDef.DraggingBusy Then RefreshImage = True
        Next

        If RefreshImage Then
            PictureBox1.Refresh()
        End If

    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles PictureBox1.MouseDown

        Select Case CurMouseLoc
            Case ZoneId.A, ZoneId.B, ZoneId.C, ZoneId.D, ZoneId.E, ZoneId.F, ZoneId.G, ZoneId.H
                ' Zone clicks reach the host only outside edit mode; in edit mode the click goes
                ' only to the indicators below.
                If Not Context_EditModus.Checked Then RaiseEvent ZoneClick(CurMouseLoc)
            Case ZoneId.J
                If Not Context_EditModus.Checked Then RaiseEvent ZoneClick(CurMouseLoc)
        End Select

        For Each TempLabelDef As clsTempIndicator In colTempLabels
            TempLabelDef.MouseDown(e)
            If TempLabelDef.RegionClicked(e) Then
                If Not Context_EditModus.Checked Then
                    RaiseEvent TagClick(TempLabelDef.Measurement_ID, My.Computer.Keyboard.ShiftKeyDown)
                End If
                ' Indicators after the first hit one do not receive MouseDown, so only one
                ' indicator reacts to a click.
                Exit For
            End If
        Next

    End Sub

    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles PictureBox1.MouseUp

        For Each TempLabelDef As clsTempIndicator In colTempLabels
            TempLabelDef.MouseUp(e)
            ' Every indicator, dragged or not, is given the current picture size here on each
            ' mouse up.
            TempLabelDef.SaveRelativeLocation(PictureBox1.Width, PictureBox1.Height)
        Next

    End Sub

    Private Sub PictureBox1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles PictureBox1.MouseLeave

        ' Clearing the zone stops the yellow highlight on the next update.
        CurMouseLoc = ZoneId.None
        PictureBox1.Refresh()

    End Sub

    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup

        Context_EditModus.Enabled = Enable_Editmode

    End Sub

    Private Sub Context_Labels_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Context_Labels.Click

        Dim frmLayLabels As New frmLabelInsert()

        ' The dialog gets the same list instance; on OK the control adopts whatever list the
        ' dialog then holds.
        frmLayLabels.TempLabels = colTempLabels

        If frmLayLabels.ShowDialog() = Windows.Forms.DialogResult.OK Then

            colTempLabels = frmLayLabels.TempLabels

        End If
        frmLayLabels.Dispose()

    End Sub

    Private Sub Context_EditModus_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles Context_EditModus.Click

        Dim TempLabelDef As clsTempIndicator

        If Not Context_EditModus.Checked Then
            Context_EditModus.Checked = True
        Else
            Context_EditModus.Checked = False
            ' Leaving edit mode writes the layout file and reloads prefixes, which picks up
            ' descriptions for indicators added through the Labels dialog.
            SaveLocations()
            RetrieveLabelDescriptions()
        End If

        ' The Labels dialog is reachable only while editing.
        Context_Labels.Enabled = Context_EditModus.Checked

        For Each TempLabelDef In colTempLabels
            TempLabelDef.EditMode = Context_EditModus.Checked
        Next

    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        TemperatureLabelsUpdate()
        PictureBox1.Refresh()

    End Sub

    Private Sub TemperatureLabelsUpdate()

        Dim TagList() As String
        Dim Index As Integer
        Dim Tag_Setpoint, Tag_Temp, Tag_Factor, Tag_Diff As Double
        Dim Tag_Unit As String
        Dim TempLabelDef As clsTempIndicator

        If colTempLabels.Count > 0 Then

            ReDim TagList(colTempLabels.Count - 1)

            For Index = 0 To colTempLabels.Count - 1
                ' Measurement IDs are converted to strings for the job; position Index in TagList
                ' matches position Index in colTempLabels.
                TagList(Index) = CType(colTempLabels(Index), clsTempIndicator).Measurement_ID

            Next

            ' Results come from the job started on the previous tick; they are used only if that
            ' job is done and returned one entry per indicator, so a list changed meanwhile skips
            ' one update.
            If RJ_Lay.IsDone Then
                If RJ_Lay.JobResults.Length = colTempLabels.Count Then

                    For Index = 0 To colTempLabels.Count - 1

                        TempLabelDef = CType(colTempLabels.Item(Index), clsTempIndicator)

                        ' Each result is temp|diff|setpoint|factor|unit; Val turns text that does
                        ' not start with a number into 0.
                        Tag_Temp = Val(RJ_Lay.JobResults(Index).Split("|"c)(0))
                        Tag_Diff = Val(RJ_Lay.JobResults(Index).Split("|"c)(1))
                        Tag_Setpoint = Val(RJ_Lay.JobResults(Index).Split("|"c)(2))
                        Tag_Factor = Val(RJ_Lay.JobResults(Index).Split("|"c)(3))
                        Tag_Unit = RJ_Lay.JobResults(Index).Split("|"c)(4)

                        If Device_is_Online Then

                            ' For example, "215.3|5|220|1|°C" goes through Value_C_or_F with
                            ' 215.3, and |215.3−220| = 4.7 is below 5, so the label is green.
                            If Tag_Unit.Contains("°") Then
                                TempLabelDef.IndicatorText = TempLabelDef.PrefixText & Value_C_or_F(CSng(Tag_Temp * Tag_Factor), True, False)
                            ElseIf Tag_Unit.Contains("qv") Then
                                TempLabelDef.IndicatorText = TempLabelDef.PrefixText & TranslatePower(CInt(Tag_Temp), PwrResolution_By_Version(), True)
                            Else
                                ' For example, "12.6|0|0|10|bar" shows "126 bar" and, with diff 0,
                                ' stays white.
                                TempLabelDef.IndicatorText = TempLabelDef.PrefixText & (Tag_Temp * Tag_Factor).ToString("F0") & " " & Tag_Unit
                            End If

                        Else
                            TempLabelDef.IndicatorText = TempLabelDef.PrefixText & "??"
                        End If

                        If Tag_Diff > 0.0 Then
                            ' The raw value is compared with the setpoint, without applying
                            ' Tag_Factor.
                            If Math.Abs(Tag_Temp - Tag_Setpoint) >= Tag_Diff Then 'boven/onder + toleranties
                                TempLabelDef.LabelColor = Drawing.Color.Red
                            Else
                                TempLabelDef.LabelColor = Drawing.Color.Green
                            End If
                        Else
                            TempLabelDef.LabelColor = Drawing.Color.White
                        End If

                        'Overeenkomstig de muisbeweging naar andere zone springen.
                        Select Case TempLabelDef.Zone
                            Case ZoneId.A
                                Select Case CurMouseLoc
                                    Case ZoneId.A, ZoneId.B, ZoneId.H, ZoneId.J
                                        TempLabelDef.LabelColor = Drawing.Color.Yellow
                                End Select
                            Case ZoneId.C
                                Select Case CurMouseLoc
                                    Case ZoneId.B, ZoneId.C, ZoneId.D, ZoneId.J
                                        TempLabelDef.LabelColor = Drawing.Color.Yellow
                                End Select
                            Case ZoneId.E
                                Select Case CurMouseLoc
                                    Case ZoneId.D, ZoneId.E, ZoneId.F, ZoneId.J
                                        TempLabelDef.LabelColor = Drawing.Color.Yellow
                                End Select
                            Case ZoneId.G
                                Select Case CurMouseLoc
                                    Case ZoneId.F, ZoneId.G, ZoneId.H, ZoneId.J
                                        TempLabelDef.LabelColor = Drawing.Color.Yellow
                                End Select
                        End Select

                    Next
                End If
            End If

            ' A new job is started on every tick with the current list, whether or not the
            ' previous one had finished; nothing is started when the list is empty.
            RJ_Lay.StartJob(JobTypeNr.Source1_LiveTrendValues, OpcResource, TagList, Nothing)
        End If

    End Sub

End Class
