''' <summary>
''' The operator screen: the trend above, the process layout, the roaster panel and the recipe
''' editors (one tab per kind) below. It hands the foreground device's resource, id and online state
''' to the panels.
''' </summary>
Public Class usrProcTrendRecipe

    Public Sub New()
        InitializeComponent()
        ' The trend shares the Y axis of the recipe curves; its Load gives the range to its pens.
        TrendMod.Y_Min = Axis_Y_Min_a
        TrendMod.Y_Max = Axis_Y_Max_a
        TrendMod.TimeNavigationEnable = True
        ProcessLayout.Enable_Editmode = True
        RecipeEditor_by_RoR.Trend = TrendMod
    End Sub

    Public Property OpcResource() As String
        Get
            Return RoasterSettings.OpcResource
        End Get
        Set(ByVal value As String)
            ProcessLayout.OpcResource = value
            RoasterSettings.OpcResource = value
            RecipeEditor_by_RoR.OpcResource = value
            RecipeEditor_Air.OpcResource = value
            RecipeEditor_Bean.OpcResource = value
        End Set
    End Property

    Public Property Device_is_Online() As Boolean
        Get
            Return RoasterSettings.Device_is_Online
        End Get
        Set(ByVal value As Boolean)
            ProcessLayout.Device_is_Online = value
            RoasterSettings.Device_is_Online = value
            RecipeEditor_Air.Device_is_Online = value
        End Set
    End Property

    Public Property Device_ID() As Integer
        Get
            Return TrendMod.Device_ID
        End Get
        Set(ByVal value As Integer)
            TrendMod.Device_ID = value
            RecipeEditor_by_RoR.Device_ID = value
        End Set
    End Property

    Private Sub usrProcTrendRecipe_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The pens the Server logs (trend types 2 to 4); the work-order pen is the trend's own.
        TrendMod.PenSelectionQuery = "SELECT id,trend_desc FROM trenddef WHERE trend_type IN (2,3,4) ORDER BY id"
        ' Under Mono the font scales the roaster panel but not its fixed split: the recipe tabs leave
        ' the panel its whole width, its up and down buttons and the margin beside them.
        SC_Settings.SplitterDistance = Math.Max(SC_Settings.SplitterDistance, RoasterSettings.BT_ValueUp.Right + 10)
    End Sub

    Private Sub TrendMod_TimingModusChangeRequest() Handles TrendMod.TimingModusChangeRequest
        ' The time button switches between the live trend and the history; a recipe run keeps its
        ' own mode.
        Select Case TrendMod.TrendCore.TimingModus
            Case clsTrendPen.tTimingModus.RealTime
                TrendMod.TrendCore.TimingModus = clsTrendPen.tTimingModus.Historical
            Case clsTrendPen.tTimingModus.Historical
                TrendMod.TrendCore.TimingModus = clsTrendPen.tTimingModus.RealTime
        End Select
    End Sub

    Private Sub TrendMod_KeyboardRequest() Handles TrendMod.KeyboardRequest
        Try
            Process.Start(KeyboardApp)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

End Class
