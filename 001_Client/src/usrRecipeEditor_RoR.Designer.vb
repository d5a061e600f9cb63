<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrRecipeEditor_RoR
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
        Me.CB_Name = New System.Windows.Forms.ComboBox()
        Me.BT_New = New System.Windows.Forms.Button()
        Me.BT_Load = New System.Windows.Forms.Button()
        Me.BT_Save = New System.Windows.Forms.Button()
        Me.BT_Record = New System.Windows.Forms.Button()
        Me.BT_Play = New System.Windows.Forms.Button()
        Me.BT_Pause = New System.Windows.Forms.Button()
        Me.BT_Stop = New System.Windows.Forms.Button()
        Me.BT_Rev = New System.Windows.Forms.Button()
        Me.BT_Fwd = New System.Windows.Forms.Button()
        Me.BT_Crack = New System.Windows.Forms.Button()
        Me.BT_Actions = New System.Windows.Forms.Button()
        Me.LB_Time = New System.Windows.Forms.Label()
        Me.PB_Curve = New System.Windows.Forms.PictureBox()
        Me.Tmr_1s = New System.Windows.Forms.Timer(Me.components)
        Me.FLP_Buttons.SuspendLayout()
        CType(Me.PB_Curve, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FLP_Buttons
        '
        Me.FLP_Buttons.AutoSize = True
        Me.FLP_Buttons.Controls.Add(Me.CB_Name)
        Me.FLP_Buttons.Controls.Add(Me.BT_New)
        Me.FLP_Buttons.Controls.Add(Me.BT_Load)
        Me.FLP_Buttons.Controls.Add(Me.BT_Save)
        Me.FLP_Buttons.Controls.Add(Me.BT_Record)
        Me.FLP_Buttons.Controls.Add(Me.BT_Play)
        Me.FLP_Buttons.Controls.Add(Me.BT_Pause)
        Me.FLP_Buttons.Controls.Add(Me.BT_Stop)
        Me.FLP_Buttons.Controls.Add(Me.BT_Rev)
        Me.FLP_Buttons.Controls.Add(Me.BT_Fwd)
        Me.FLP_Buttons.Controls.Add(Me.BT_Crack)
        Me.FLP_Buttons.Controls.Add(Me.BT_Actions)
        Me.FLP_Buttons.Controls.Add(Me.LB_Time)
        Me.FLP_Buttons.Dock = System.Windows.Forms.DockStyle.Top
        Me.FLP_Buttons.Location = New System.Drawing.Point(0, 0)
        Me.FLP_Buttons.Name = "FLP_Buttons"
        Me.FLP_Buttons.Size = New System.Drawing.Size(400, 64)
        Me.FLP_Buttons.TabIndex = 0
        '
        'CB_Name
        '
        Me.CB_Name.Location = New System.Drawing.Point(3, 4)
        Me.CB_Name.Margin = New System.Windows.Forms.Padding(3, 4, 3, 3)
        Me.CB_Name.Name = "CB_Name"
        Me.CB_Name.Size = New System.Drawing.Size(140, 21)
        Me.CB_Name.TabIndex = 0
        '
        'BT_New
        '
        Me.BT_New.Location = New System.Drawing.Point(149, 3)
        Me.BT_New.Name = "BT_New"
        Me.BT_New.Size = New System.Drawing.Size(44, 26)
        Me.BT_New.TabIndex = 1
        Me.BT_New.Text = "New"
        Me.BT_New.UseVisualStyleBackColor = True
        '
        'BT_Load
        '
        Me.BT_Load.Location = New System.Drawing.Point(199, 3)
        Me.BT_Load.Name = "BT_Load"
        Me.BT_Load.Size = New System.Drawing.Size(44, 26)
        Me.BT_Load.TabIndex = 2
        Me.BT_Load.Text = "Load"
        Me.BT_Load.UseVisualStyleBackColor = True
        '
        'BT_Save
        '
        Me.BT_Save.Location = New System.Drawing.Point(249, 3)
        Me.BT_Save.Name = "BT_Save"
        Me.BT_Save.Size = New System.Drawing.Size(44, 26)
        Me.BT_Save.TabIndex = 3
        Me.BT_Save.Text = "Save"
        Me.BT_Save.UseVisualStyleBackColor = True
        '
        'BT_Record
        '
        Me.BT_Record.ForeColor = System.Drawing.Color.Red
        Me.BT_Record.Location = New System.Drawing.Point(299, 3)
        Me.BT_Record.Name = "BT_Record"
        Me.BT_Record.Size = New System.Drawing.Size(44, 26)
        Me.BT_Record.TabIndex = 4
        Me.BT_Record.Text = "Rec"
        Me.BT_Record.UseVisualStyleBackColor = True
        '
        'BT_Play
        '
        Me.BT_Play.Location = New System.Drawing.Point(349, 3)
        Me.BT_Play.Name = "BT_Play"
        Me.BT_Play.Size = New System.Drawing.Size(44, 26)
        Me.BT_Play.TabIndex = 5
        Me.BT_Play.Text = "Play"
        Me.BT_Play.UseVisualStyleBackColor = True
        '
        'BT_Pause
        '
        Me.BT_Pause.Location = New System.Drawing.Point(3, 35)
        Me.BT_Pause.Name = "BT_Pause"
        Me.BT_Pause.Size = New System.Drawing.Size(44, 26)
        Me.BT_Pause.TabIndex = 6
        Me.BT_Pause.Text = "Pause"
        Me.BT_Pause.UseVisualStyleBackColor = True
        '
        'BT_Stop
        '
        Me.BT_Stop.Location = New System.Drawing.Point(53, 35)
        Me.BT_Stop.Name = "BT_Stop"
        Me.BT_Stop.Size = New System.Drawing.Size(44, 26)
        Me.BT_Stop.TabIndex = 7
        Me.BT_Stop.Text = "Stop"
        Me.BT_Stop.UseVisualStyleBackColor = True
        '
        'BT_Rev
        '
        Me.BT_Rev.Location = New System.Drawing.Point(103, 35)
        Me.BT_Rev.Name = "BT_Rev"
        Me.BT_Rev.Size = New System.Drawing.Size(44, 26)
        Me.BT_Rev.TabIndex = 8
        Me.BT_Rev.Text = "<<"
        Me.BT_Rev.UseVisualStyleBackColor = True
        '
        'BT_Fwd
        '
        Me.BT_Fwd.Location = New System.Drawing.Point(153, 35)
        Me.BT_Fwd.Name = "BT_Fwd"
        Me.BT_Fwd.Size = New System.Drawing.Size(44, 26)
        Me.BT_Fwd.TabIndex = 9
        Me.BT_Fwd.Text = ">>"
        Me.BT_Fwd.UseVisualStyleBackColor = True
        '
        'BT_Crack
        '
        Me.BT_Crack.Location = New System.Drawing.Point(203, 35)
        Me.BT_Crack.Name = "BT_Crack"
        Me.BT_Crack.Size = New System.Drawing.Size(44, 26)
        Me.BT_Crack.TabIndex = 10
        Me.BT_Crack.Text = "Crack"
        Me.BT_Crack.UseVisualStyleBackColor = True
        '
        'BT_Actions
        '
        Me.BT_Actions.Location = New System.Drawing.Point(253, 35)
        Me.BT_Actions.Name = "BT_Actions"
        Me.BT_Actions.Size = New System.Drawing.Size(60, 26)
        Me.BT_Actions.TabIndex = 11
        Me.BT_Actions.Text = "Actions..."
        Me.BT_Actions.UseVisualStyleBackColor = True
        '
        'LB_Time
        '
        Me.LB_Time.AutoSize = True
        Me.LB_Time.Location = New System.Drawing.Point(319, 41)
        Me.LB_Time.Margin = New System.Windows.Forms.Padding(3, 9, 3, 0)
        Me.LB_Time.Name = "LB_Time"
        Me.LB_Time.Size = New System.Drawing.Size(0, 13)
        Me.LB_Time.TabIndex = 12
        '
        'PB_Curve
        '
        Me.PB_Curve.BackColor = System.Drawing.Color.White
        Me.PB_Curve.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PB_Curve.Location = New System.Drawing.Point(0, 64)
        Me.PB_Curve.Name = "PB_Curve"
        Me.PB_Curve.Size = New System.Drawing.Size(400, 236)
        Me.PB_Curve.TabIndex = 1
        Me.PB_Curve.TabStop = False
        '
        'Tmr_1s
        '
        Me.Tmr_1s.Enabled = True
        Me.Tmr_1s.Interval = 1000
        '
        'usrRecipeEditor_RoR
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PB_Curve)
        Me.Controls.Add(Me.FLP_Buttons)
        Me.Name = "usrRecipeEditor_RoR"
        Me.Size = New System.Drawing.Size(400, 300)
        Me.FLP_Buttons.ResumeLayout(False)
        Me.FLP_Buttons.PerformLayout()
        CType(Me.PB_Curve, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FLP_Buttons As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents CB_Name As System.Windows.Forms.ComboBox
    Friend WithEvents BT_New As System.Windows.Forms.Button
    Friend WithEvents BT_Load As System.Windows.Forms.Button
    Friend WithEvents BT_Save As System.Windows.Forms.Button
    Friend WithEvents BT_Record As System.Windows.Forms.Button
    Friend WithEvents BT_Play As System.Windows.Forms.Button
    Friend WithEvents BT_Pause As System.Windows.Forms.Button
    Friend WithEvents BT_Stop As System.Windows.Forms.Button
    Friend WithEvents BT_Rev As System.Windows.Forms.Button
    Friend WithEvents BT_Fwd As System.Windows.Forms.Button
    Friend WithEvents BT_Crack As System.Windows.Forms.Button
    Friend WithEvents BT_Actions As System.Windows.Forms.Button
    Friend WithEvents LB_Time As System.Windows.Forms.Label
    Friend WithEvents PB_Curve As System.Windows.Forms.PictureBox
    Friend WithEvents Tmr_1s As System.Windows.Forms.Timer
End Class
