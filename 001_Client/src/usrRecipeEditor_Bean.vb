Imports LogServices.RealtimeData

''' <summary>
''' The bean recipe editor (.RC2 in RecipePath): name, new, load, save, play, stop and the curve.
''' A point on the curve is dragged with the left button, a click on the curve between points adds
''' one there, and the right button makes a point a buzzer point or an ordinary one again. Each new
''' setpoint of the recipe is written to the roaster's air temperature setpoint (tag 58).
''' </summary>
Public Class usrRecipeEditor_Bean
    Friend WithEvents CurrentRecipe As clsRecipe_by_bean
    Private RJ_Write As RemoteJob
    Private DragPoint As clsRecipe_by_bean.CurvePoint
    Private DragFrom As Point
    Public OpcResource As String = ""

    Public Sub New()
        InitializeComponent()
        ' The job joins the list before the realtime client's thread starts to walk it.
        RJ_Write = New RemoteJob
        RealtimeClient.JobList.Add(RJ_Write)
        CurrentRecipe = New clsRecipe_by_bean(RecipePath)
        TB_Name.Text = CurrentRecipe.RecipeName
        ListRecipes()
    End Sub

    Private Sub ListRecipes()
        CB_Recipes.Items.Clear()
        CB_Recipes.Items.AddRange(RecipeNames(clsRecipe_by_bean.DEFAULT_EXTENSION))
    End Sub

    ''' <summary>
    ''' Stopped, the recipe gives the roaster its first point's temperature: only while the editor is
    ''' shown, so that an editor out of sight leaves the roaster's setpoint alone.
    ''' </summary>
    Private Sub Tmr_1s_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tmr_1s.Tick
        If Me.Visible Or CurrentRecipe.CurrentState = clsRecipe_by_bean.STATES.PLAY Then CurrentRecipe.TmrTick()
        PB_Curve.Invalidate()
    End Sub

    ''' <summary>-1 is the recipe's "no setpoint" (no segment of the curve at that time).</summary>
    Private Sub CurrentRecipe_TemperatureChange(ByVal NewTemperature As Integer) Handles CurrentRecipe.TemperatureChange
        If OpcResource = "" Or NewTemperature < 0 Then Exit Sub
        RJ_Write.StartJob(JobTypeNr.Source3_WritePlcValues, OpcResource, New String() {"58"}, New String() {NewTemperature})
    End Sub

    Private Sub CurrentRecipe_Changed() Handles CurrentRecipe.RecipeContentsChanged, CurrentRecipe.RecipeStateChanged
        PB_Curve.Invalidate()
    End Sub

    Private Sub CurrentRecipe_BuzzerRequested() Handles CurrentRecipe.BuzzerRequested
        Beep()
    End Sub

    Private Sub PB_Curve_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PB_Curve.Paint
        Dim State As String = ""
        If CurrentRecipe.CurrentState = clsRecipe_by_bean.STATES.PLAY Then State = CurrentRecipe.CurrentState.ToString
        CurrentRecipe.VisualizeCurve(PB_Curve, e.Graphics, State)
    End Sub

    ''' <summary>
    ''' The point under the mouse, or a new one where the curve is clicked: its place is worked out
    ''' from the start point's dot with the scale of the last drawing.
    ''' </summary>
    Private Sub PB_Curve_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_Curve.MouseDown
        DragPoint = Nothing
        If CurrentRecipe.CurvePoints.Count = 0 Then Exit Sub
        For Each P As clsRecipe_by_bean.CurvePoint In CurrentRecipe.CurvePoints
            If P.ImagePosition.Contains(e.Location) Then DragPoint = P
        Next
        If e.Button = MouseButtons.Right Then
            If DragPoint IsNot Nothing Then DragPoint.attrib_BuzzerPoint = Not DragPoint.attrib_BuzzerPoint
            DragPoint = Nothing
            PB_Curve.Invalidate()
            Exit Sub
        End If
        If DragPoint Is Nothing Then
            Dim P0 As clsRecipe_by_bean.CurvePoint = CurrentRecipe.CurvePoints(0)
            Dim X As Single = P0.X_Position + (e.X - P0.ImagePosition.X - P0.ImagePosition.Width / 2) * clsRecipe_by_bean.CurvePoint.PixelTo_X
            Dim T As Single = CurrentRecipe.InterpolateSetpoint(X)
            Dim Y As Single = P0.ImagePosition.Y + P0.ImagePosition.Height / 2 - (T - P0.Temperature) / clsRecipe_by_bean.CurvePoint.PixelTo_Y
            If T < 0 Or Math.Abs(e.Y - Y) > 5 Then Exit Sub
            DragPoint = New clsRecipe_by_bean.CurvePoint(clsRecipe_by_bean.POINT_ATTRIBUTES.MIDDLEPOINT, X, T)
            CurrentRecipe.AddCurvePoint(DragPoint)
        End If
        DragFrom = e.Location
    End Sub

    ''' <summary>The start and end points keep their times; every point keeps within the axis.</summary>
    Private Sub PB_Curve_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_Curve.MouseMove
        If DragPoint Is Nothing Then Exit Sub
        If DragPoint.PointAttribute = clsRecipe_by_bean.POINT_ATTRIBUTES.MIDDLEPOINT Then
            DragPoint.X_Position += (e.X - DragFrom.X) * clsRecipe_by_bean.CurvePoint.PixelTo_X
        End If
        DragPoint.Temperature -= (e.Y - DragFrom.Y) * clsRecipe_by_bean.CurvePoint.PixelTo_Y
        DragFrom = e.Location
        CurrentRecipe.ReSortCurvePoints()
    End Sub

    Private Sub PB_Curve_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_Curve.MouseUp
        DragPoint = Nothing
    End Sub

    Private Sub TB_Name_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TB_Name.TextChanged
        CurrentRecipe.RecipeName = TB_Name.Text
    End Sub

    Private Sub BT_New_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_New.Click
        CurrentRecipe = New clsRecipe_by_bean(RecipePath)
        TB_Name.Text = CurrentRecipe.RecipeName
        PB_Curve.Invalidate()
    End Sub

    Private Sub BT_Load_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Load.Click
        CurrentRecipe.LoadRecipe(RecipePath & "\" & CB_Recipes.Text & clsRecipe_by_bean.DEFAULT_EXTENSION)
        TB_Name.Text = CB_Recipes.Text
    End Sub

    Private Sub BT_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Save.Click
        CurrentRecipe.SaveRecipe()
        ListRecipes()
    End Sub

    Private Sub BT_Play_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Play.Click
        CurrentRecipe.CurrentState = clsRecipe_by_bean.STATES.PLAY
    End Sub

    Private Sub BT_Stop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Stop.Click
        CurrentRecipe.CurrentState = clsRecipe_by_bean.STATES.STOPPED
    End Sub

    Private Sub usrRecipeEditor_Bean_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RJ_Write.DisposeRequest = True
    End Sub
End Class
