<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrProcTrendRecipe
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
    'RoasterSettings sits seven containers below this control (SC_Settings.Panel1, SC_Settings,
    'SC_Bottom.Panel2, SC_Bottom, SC_Main.Panel2, SC_Main, Me): usrRoasterSettings counts on it.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SC_Main = New System.Windows.Forms.SplitContainer()
        Me.TrendMod = New Client.usrTrendMod_Paneled()
        Me.SC_Bottom = New System.Windows.Forms.SplitContainer()
        Me.ProcessLayout = New Client.usrProcessLayout()
        Me.SC_Settings = New System.Windows.Forms.SplitContainer()
        Me.RoasterSettings = New Client.usrRoasterSettings()
        Me.TC_Recipes = New System.Windows.Forms.TabControl()
        Me.TP_RoR = New System.Windows.Forms.TabPage()
        Me.RecipeEditor_by_RoR = New Client.usrRecipeEditor_RoR()
        Me.TP_Air = New System.Windows.Forms.TabPage()
        Me.RecipeEditor_Air = New Client.usrRecipeEditor_Air()
        Me.TP_Bean = New System.Windows.Forms.TabPage()
        Me.RecipeEditor_Bean = New Client.usrRecipeEditor_Bean()
        CType(Me.SC_Main, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SC_Main.Panel1.SuspendLayout()
        Me.SC_Main.Panel2.SuspendLayout()
        Me.SC_Main.SuspendLayout()
        CType(Me.SC_Bottom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SC_Bottom.Panel1.SuspendLayout()
        Me.SC_Bottom.Panel2.SuspendLayout()
        Me.SC_Bottom.SuspendLayout()
        CType(Me.SC_Settings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SC_Settings.Panel1.SuspendLayout()
        Me.SC_Settings.Panel2.SuspendLayout()
        Me.SC_Settings.SuspendLayout()
        Me.TC_Recipes.SuspendLayout()
        Me.TP_RoR.SuspendLayout()
        Me.SuspendLayout()
        '
        'SC_Main
        '
        Me.SC_Main.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SC_Main.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SC_Main.Location = New System.Drawing.Point(0, 0)
        Me.SC_Main.Name = "SC_Main"
        Me.SC_Main.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SC_Main.Panel1
        '
        Me.SC_Main.Panel1.Controls.Add(Me.TrendMod)
        '
        'SC_Main.Panel2
        '
        Me.SC_Main.Panel2.Controls.Add(Me.SC_Bottom)
        Me.SC_Main.Size = New System.Drawing.Size(1024, 700)
        Me.SC_Main.SplitterDistance = 360
        Me.SC_Main.TabIndex = 0
        '
        'TrendMod
        '
        Me.TrendMod.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TrendMod.Location = New System.Drawing.Point(0, 0)
        Me.TrendMod.Name = "TrendMod"
        Me.TrendMod.Size = New System.Drawing.Size(1024, 360)
        Me.TrendMod.TabIndex = 0
        '
        'SC_Bottom
        '
        Me.SC_Bottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SC_Bottom.Location = New System.Drawing.Point(0, 0)
        Me.SC_Bottom.Name = "SC_Bottom"
        '
        'SC_Bottom.Panel1
        '
        Me.SC_Bottom.Panel1.Controls.Add(Me.ProcessLayout)
        '
        'SC_Bottom.Panel2
        '
        Me.SC_Bottom.Panel2.Controls.Add(Me.SC_Settings)
        Me.SC_Bottom.Size = New System.Drawing.Size(1024, 336)
        Me.SC_Bottom.SplitterDistance = 250
        Me.SC_Bottom.TabIndex = 0
        '
        'ProcessLayout
        '
        Me.ProcessLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProcessLayout.Location = New System.Drawing.Point(0, 0)
        Me.ProcessLayout.Name = "ProcessLayout"
        Me.ProcessLayout.Size = New System.Drawing.Size(250, 336)
        Me.ProcessLayout.TabIndex = 0
        '
        'SC_Settings
        '
        Me.SC_Settings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SC_Settings.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SC_Settings.Location = New System.Drawing.Point(0, 0)
        Me.SC_Settings.Name = "SC_Settings"
        '
        'SC_Settings.Panel1
        '
        Me.SC_Settings.Panel1.Controls.Add(Me.RoasterSettings)
        '
        'SC_Settings.Panel2
        '
        Me.SC_Settings.Panel2.Controls.Add(Me.TC_Recipes)
        Me.SC_Settings.Size = New System.Drawing.Size(770, 336)
        Me.SC_Settings.SplitterDistance = 490
        Me.SC_Settings.TabIndex = 0
        '
        'RoasterSettings
        '
        Me.RoasterSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RoasterSettings.Location = New System.Drawing.Point(0, 0)
        Me.RoasterSettings.Name = "RoasterSettings"
        Me.RoasterSettings.Size = New System.Drawing.Size(520, 336)
        Me.RoasterSettings.TabIndex = 0
        '
        'TC_Recipes
        '
        Me.TC_Recipes.Controls.Add(Me.TP_RoR)
        Me.TC_Recipes.Controls.Add(Me.TP_Air)
        Me.TC_Recipes.Controls.Add(Me.TP_Bean)
        Me.TC_Recipes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TC_Recipes.Location = New System.Drawing.Point(0, 0)
        Me.TC_Recipes.Name = "TC_Recipes"
        Me.TC_Recipes.SelectedIndex = 0
        Me.TC_Recipes.Size = New System.Drawing.Size(276, 336)
        Me.TC_Recipes.TabIndex = 0
        '
        'TP_RoR
        '
        Me.TP_RoR.Controls.Add(Me.RecipeEditor_by_RoR)
        Me.TP_RoR.Location = New System.Drawing.Point(4, 22)
        Me.TP_RoR.Name = "TP_RoR"
        Me.TP_RoR.Size = New System.Drawing.Size(268, 310)
        Me.TP_RoR.TabIndex = 0
        Me.TP_RoR.Text = "RoR"
        Me.TP_RoR.UseVisualStyleBackColor = True
        '
        'RecipeEditor_by_RoR
        '
        Me.RecipeEditor_by_RoR.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RecipeEditor_by_RoR.Location = New System.Drawing.Point(0, 0)
        Me.RecipeEditor_by_RoR.Name = "RecipeEditor_by_RoR"
        Me.RecipeEditor_by_RoR.Size = New System.Drawing.Size(268, 310)
        Me.RecipeEditor_by_RoR.TabIndex = 0
        '
        'TP_Air
        '
        Me.TP_Air.Controls.Add(Me.RecipeEditor_Air)
        Me.TP_Air.Location = New System.Drawing.Point(4, 22)
        Me.TP_Air.Name = "TP_Air"
        Me.TP_Air.Size = New System.Drawing.Size(268, 310)
        Me.TP_Air.TabIndex = 1
        Me.TP_Air.Text = "Air"
        Me.TP_Air.UseVisualStyleBackColor = True
        '
        'RecipeEditor_Air
        '
        Me.RecipeEditor_Air.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RecipeEditor_Air.Name = "RecipeEditor_Air"
        '
        'TP_Bean
        '
        Me.TP_Bean.Controls.Add(Me.RecipeEditor_Bean)
        Me.TP_Bean.Location = New System.Drawing.Point(4, 22)
        Me.TP_Bean.Name = "TP_Bean"
        Me.TP_Bean.Size = New System.Drawing.Size(268, 310)
        Me.TP_Bean.TabIndex = 2
        Me.TP_Bean.Text = "Bean"
        Me.TP_Bean.UseVisualStyleBackColor = True
        '
        'RecipeEditor_Bean
        '
        Me.RecipeEditor_Bean.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RecipeEditor_Bean.Name = "RecipeEditor_Bean"
        '
        'usrProcTrendRecipe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SC_Main)
        Me.Name = "usrProcTrendRecipe"
        Me.Size = New System.Drawing.Size(1024, 700)
        Me.SC_Main.Panel1.ResumeLayout(False)
        Me.SC_Main.Panel2.ResumeLayout(False)
        CType(Me.SC_Main, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SC_Main.ResumeLayout(False)
        Me.SC_Bottom.Panel1.ResumeLayout(False)
        Me.SC_Bottom.Panel2.ResumeLayout(False)
        CType(Me.SC_Bottom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SC_Bottom.ResumeLayout(False)
        Me.SC_Settings.Panel1.ResumeLayout(False)
        Me.SC_Settings.Panel2.ResumeLayout(False)
        CType(Me.SC_Settings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SC_Settings.ResumeLayout(False)
        Me.TC_Recipes.ResumeLayout(False)
        Me.TP_RoR.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SC_Main As System.Windows.Forms.SplitContainer
    Friend WithEvents TrendMod As Client.usrTrendMod_Paneled
    Friend WithEvents SC_Bottom As System.Windows.Forms.SplitContainer
    Friend WithEvents ProcessLayout As Client.usrProcessLayout
    Friend WithEvents SC_Settings As System.Windows.Forms.SplitContainer
    Friend WithEvents RoasterSettings As Client.usrRoasterSettings
    Friend WithEvents TC_Recipes As System.Windows.Forms.TabControl
    Friend WithEvents TP_RoR As System.Windows.Forms.TabPage
    Friend WithEvents RecipeEditor_by_RoR As Client.usrRecipeEditor_RoR
    Friend WithEvents TP_Air As System.Windows.Forms.TabPage
    Friend WithEvents TP_Bean As System.Windows.Forms.TabPage
    Friend WithEvents RecipeEditor_Air As Client.usrRecipeEditor_Air
    Friend WithEvents RecipeEditor_Bean As Client.usrRecipeEditor_Bean
End Class
