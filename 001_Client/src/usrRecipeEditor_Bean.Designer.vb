<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrRecipeEditor_Bean
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.FLP_Buttons = New System.Windows.Forms.FlowLayoutPanel()
        Me.TB_Name = New System.Windows.Forms.TextBox()
        Me.BT_New = New System.Windows.Forms.Button()
        Me.CB_Recipes = New System.Windows.Forms.ComboBox()
        Me.BT_Load = New System.Windows.Forms.Button()
        Me.BT_Save = New System.Windows.Forms.Button()
        Me.BT_Play = New System.Windows.Forms.Button()
        Me.BT_Stop = New System.Windows.Forms.Button()
        Me.PB_Curve = New System.Windows.Forms.PictureBox()
        Me.Tmr_1s = New System.Windows.Forms.Timer(Me.components)
        Me.FLP_Buttons.SuspendLayout()
        CType(Me.PB_Curve, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FLP_Buttons
        '
        Me.FLP_Buttons.AutoSize = True
        Me.FLP_Buttons.Controls.Add(Me.TB_Name)
        Me.FLP_Buttons.Controls.Add(Me.BT_New)
        Me.FLP_Buttons.Controls.Add(Me.CB_Recipes)
        Me.FLP_Buttons.Controls.Add(Me.BT_Load)
        Me.FLP_Buttons.Controls.Add(Me.BT_Save)
        Me.FLP_Buttons.Controls.Add(Me.BT_Play)
        Me.FLP_Buttons.Controls.Add(Me.BT_Stop)
        Me.FLP_Buttons.Dock = System.Windows.Forms.DockStyle.Top
        Me.FLP_Buttons.Location = New System.Drawing.Point(0, 0)
        Me.FLP_Buttons.Name = "FLP_Buttons"
        Me.FLP_Buttons.Size = New System.Drawing.Size(500, 58)
        Me.FLP_Buttons.TabIndex = 0
        '
        'TB_Name
        '
        Me.TB_Name.Location = New System.Drawing.Point(3, 5)
        Me.TB_Name.Name = "TB_Name"
        Me.TB_Name.Size = New System.Drawing.Size(130, 20)
        Me.TB_Name.TabIndex = 0
        '
        'BT_New
        '
        Me.BT_New.Location = New System.Drawing.Point(136, 3)
        Me.BT_New.Name = "BT_New"
        Me.BT_New.Size = New System.Drawing.Size(55, 24)
        Me.BT_New.TabIndex = 1
        Me.BT_New.Text = "New"
        Me.BT_New.UseVisualStyleBackColor = True
        '
        'CB_Recipes
        '
        Me.CB_Recipes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_Recipes.Location = New System.Drawing.Point(197, 5)
        Me.CB_Recipes.Name = "CB_Recipes"
        Me.CB_Recipes.Size = New System.Drawing.Size(130, 21)
        Me.CB_Recipes.TabIndex = 2
        '
        'BT_Load
        '
        Me.BT_Load.Location = New System.Drawing.Point(330, 3)
        Me.BT_Load.Name = "BT_Load"
        Me.BT_Load.Size = New System.Drawing.Size(55, 24)
        Me.BT_Load.TabIndex = 3
        Me.BT_Load.Text = "Load"
        Me.BT_Load.UseVisualStyleBackColor = True
        '
        'BT_Save
        '
        Me.BT_Save.Location = New System.Drawing.Point(388, 3)
        Me.BT_Save.Name = "BT_Save"
        Me.BT_Save.Size = New System.Drawing.Size(55, 24)
        Me.BT_Save.TabIndex = 4
        Me.BT_Save.Text = "Save"
        Me.BT_Save.UseVisualStyleBackColor = True
        '
        'BT_Play
        '
        Me.BT_Play.Location = New System.Drawing.Point(3, 31)
        Me.BT_Play.Name = "BT_Play"
        Me.BT_Play.Size = New System.Drawing.Size(55, 24)
        Me.BT_Play.TabIndex = 5
        Me.BT_Play.Text = "Play"
        Me.BT_Play.UseVisualStyleBackColor = True
        '
        'BT_Stop
        '
        Me.BT_Stop.Location = New System.Drawing.Point(61, 31)
        Me.BT_Stop.Name = "BT_Stop"
        Me.BT_Stop.Size = New System.Drawing.Size(55, 24)
        Me.BT_Stop.TabIndex = 6
        Me.BT_Stop.Text = "Stop"
        Me.BT_Stop.UseVisualStyleBackColor = True
        '
        'PB_Curve
        '
        Me.PB_Curve.BackColor = System.Drawing.Color.White
        Me.PB_Curve.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PB_Curve.Location = New System.Drawing.Point(0, 58)
        Me.PB_Curve.Name = "PB_Curve"
        Me.PB_Curve.Size = New System.Drawing.Size(500, 278)
        Me.PB_Curve.TabIndex = 7
        Me.PB_Curve.TabStop = False
        '
        'Tmr_1s
        '
        Me.Tmr_1s.Enabled = True
        Me.Tmr_1s.Interval = 1000
        '
        'usrRecipeEditor_Bean
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PB_Curve)
        Me.Controls.Add(Me.FLP_Buttons)
        Me.Name = "usrRecipeEditor_Bean"
        Me.Size = New System.Drawing.Size(500, 336)
        Me.FLP_Buttons.ResumeLayout(False)
        Me.FLP_Buttons.PerformLayout()
        CType(Me.PB_Curve, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FLP_Buttons As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents TB_Name As System.Windows.Forms.TextBox
    Friend WithEvents BT_New As System.Windows.Forms.Button
    Friend WithEvents CB_Recipes As System.Windows.Forms.ComboBox
    Friend WithEvents BT_Load As System.Windows.Forms.Button
    Friend WithEvents BT_Save As System.Windows.Forms.Button
    Friend WithEvents BT_Play As System.Windows.Forms.Button
    Friend WithEvents BT_Stop As System.Windows.Forms.Button
    Friend WithEvents PB_Curve As System.Windows.Forms.PictureBox
    Friend WithEvents Tmr_1s As System.Windows.Forms.Timer
End Class
