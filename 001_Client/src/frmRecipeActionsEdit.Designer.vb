<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRecipeActionsEdit
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
    Friend WithEvents CB_Triggertype As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents UpDn_TriggerValue_a As Client.usrNumUpDn_Touch
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CB_Action As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PB_Cancel As System.Windows.Forms.Button
    Friend WithEvents PB_Ok As System.Windows.Forms.Button
    Friend WithEvents UpDn_TriggerValue_b As Client.usrNumUpDn_Touch
    Friend WithEvents UpDn_ActionDuration_a As Client.usrNumUpDn_Touch
    Friend WithEvents Groupbox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RB_Timed As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Infinite As System.Windows.Forms.RadioButton
    Friend WithEvents UpDn_ActionDuration_b As Client.usrNumUpDn_Touch
    Friend WithEvents UpDn_ActionParameter As Client.usrNumUpDn_Touch

    'Required by the Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CB_Triggertype = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CB_Action = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PB_Cancel = New System.Windows.Forms.Button()
        Me.PB_Ok = New System.Windows.Forms.Button()
        Me.Groupbox1 = New System.Windows.Forms.GroupBox()
        Me.RB_Timed = New System.Windows.Forms.RadioButton()
        Me.RB_Infinite = New System.Windows.Forms.RadioButton()
        Me.UpDn_ActionDuration_b = New Client.usrNumUpDn_Touch()
        Me.UpDn_ActionParameter = New Client.usrNumUpDn_Touch()
        Me.UpDn_ActionDuration_a = New Client.usrNumUpDn_Touch()
        Me.UpDn_TriggerValue_b = New Client.usrNumUpDn_Touch()
        Me.UpDn_TriggerValue_a = New Client.usrNumUpDn_Touch()
        Me.Groupbox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CB_Triggertype
        '
        Me.CB_Triggertype.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_Triggertype.FormattingEnabled = True
        Me.CB_Triggertype.Location = New System.Drawing.Point(15, 27)
        Me.CB_Triggertype.Name = "CB_Triggertype"
        Me.CB_Triggertype.Size = New System.Drawing.Size(292, 26)
        Me.CB_Triggertype.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Trigger type"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Trigger value"
        '
        'CB_Action
        '
        Me.CB_Action.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_Action.FormattingEnabled = True
        Me.CB_Action.Location = New System.Drawing.Point(15, 136)
        Me.CB_Action.Name = "CB_Action"
        Me.CB_Action.Size = New System.Drawing.Size(292, 26)
        Me.CB_Action.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 118)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(37, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Action"
        '
        'PB_Cancel
        '
        Me.PB_Cancel.Image = My.Resources.Resources.icon_cancel
        Me.PB_Cancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.PB_Cancel.Location = New System.Drawing.Point(15, 294)
        Me.PB_Cancel.Name = "PB_Cancel"
        Me.PB_Cancel.Size = New System.Drawing.Size(117, 66)
        Me.PB_Cancel.TabIndex = 8
        Me.PB_Cancel.Text = "Cancel"
        Me.PB_Cancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.PB_Cancel.UseVisualStyleBackColor = True
        '
        'PB_Ok
        '
        Me.PB_Ok.Location = New System.Drawing.Point(232, 294)
        Me.PB_Ok.Name = "PB_Ok"
        Me.PB_Ok.Size = New System.Drawing.Size(75, 66)
        Me.PB_Ok.TabIndex = 9
        Me.PB_Ok.Text = "Ok"
        Me.PB_Ok.UseVisualStyleBackColor = True
        '
        'Groupbox1
        '
        Me.Groupbox1.Controls.Add(Me.RB_Timed)
        Me.Groupbox1.Controls.Add(Me.RB_Infinite)
        Me.Groupbox1.Controls.Add(Me.UpDn_ActionDuration_b)
        Me.Groupbox1.Controls.Add(Me.UpDn_ActionParameter)
        Me.Groupbox1.Controls.Add(Me.UpDn_ActionDuration_a)
        Me.Groupbox1.Location = New System.Drawing.Point(15, 168)
        Me.Groupbox1.Name = "Groupbox1"
        Me.Groupbox1.Size = New System.Drawing.Size(292, 120)
        Me.Groupbox1.TabIndex = 10
        Me.Groupbox1.TabStop = False
        Me.Groupbox1.Text = "Duration"
        '
        'RB_Timed
        '
        Me.RB_Timed.AutoSize = True
        Me.RB_Timed.Location = New System.Drawing.Point(6, 47)
        Me.RB_Timed.Name = "RB_Timed"
        Me.RB_Timed.Size = New System.Drawing.Size(54, 17)
        Me.RB_Timed.TabIndex = 0
        Me.RB_Timed.Text = "Timed"
        Me.RB_Timed.UseVisualStyleBackColor = True
        '
        'RB_Infinite
        '
        Me.RB_Infinite.AutoSize = True
        Me.RB_Infinite.Checked = True
        Me.RB_Infinite.Location = New System.Drawing.Point(6, 24)
        Me.RB_Infinite.Name = "RB_Infinite"
        Me.RB_Infinite.Size = New System.Drawing.Size(56, 17)
        Me.RB_Infinite.TabIndex = 0
        Me.RB_Infinite.TabStop = True
        Me.RB_Infinite.Text = "Infinite"
        Me.RB_Infinite.UseVisualStyleBackColor = True
        '
        'UpDn_ActionDuration_b
        '
        Me.UpDn_ActionDuration_b.DecimalPlaces = 0
        Me.UpDn_ActionDuration_b.EditEnabled = True
        Me.UpDn_ActionDuration_b.EngUnits = "sec"
        Me.UpDn_ActionDuration_b.Location = New System.Drawing.Point(160, 70)
        Me.UpDn_ActionDuration_b.Maximum = 59.0!
        Me.UpDn_ActionDuration_b.Minimum = 0.0!
        Me.UpDn_ActionDuration_b.MinimumSize = New System.Drawing.Size(20, 20)
        Me.UpDn_ActionDuration_b.Name = "UpDn_ActionDuration_b"
        Me.UpDn_ActionDuration_b.ParameterName = ""
        Me.UpDn_ActionDuration_b.Show_UpDn_Buttons = True
        Me.UpDn_ActionDuration_b.Size = New System.Drawing.Size(111, 26)
        Me.UpDn_ActionDuration_b.TabIndex = 2
        Me.UpDn_ActionDuration_b.Value = 0.0!
        '
        'UpDn_ActionParameter
        '
        Me.UpDn_ActionParameter.DecimalPlaces = 0
        Me.UpDn_ActionParameter.EditEnabled = True
        Me.UpDn_ActionParameter.EngUnits = "%"
        Me.UpDn_ActionParameter.Location = New System.Drawing.Point(160, 27)
        Me.UpDn_ActionParameter.Maximum = 100.0!
        Me.UpDn_ActionParameter.Minimum = 0.0!
        Me.UpDn_ActionParameter.MinimumSize = New System.Drawing.Size(20, 20)
        Me.UpDn_ActionParameter.Name = "UpDn_ActionParameter"
        Me.UpDn_ActionParameter.ParameterName = ""
        Me.UpDn_ActionParameter.Show_UpDn_Buttons = True
        Me.UpDn_ActionParameter.Size = New System.Drawing.Size(111, 26)
        Me.UpDn_ActionParameter.TabIndex = 2
        Me.UpDn_ActionParameter.Value = 0.0!
        '
        'UpDn_ActionDuration_a
        '
        Me.UpDn_ActionDuration_a.DecimalPlaces = 0
        Me.UpDn_ActionDuration_a.EditEnabled = True
        Me.UpDn_ActionDuration_a.EngUnits = "min"
        Me.UpDn_ActionDuration_a.Location = New System.Drawing.Point(26, 70)
        Me.UpDn_ActionDuration_a.Maximum = 15.0!
        Me.UpDn_ActionDuration_a.Minimum = 0.0!
        Me.UpDn_ActionDuration_a.MinimumSize = New System.Drawing.Size(20, 20)
        Me.UpDn_ActionDuration_a.Name = "UpDn_ActionDuration_a"
        Me.UpDn_ActionDuration_a.ParameterName = ""
        Me.UpDn_ActionDuration_a.Show_UpDn_Buttons = True
        Me.UpDn_ActionDuration_a.Size = New System.Drawing.Size(111, 26)
        Me.UpDn_ActionDuration_a.TabIndex = 2
        Me.UpDn_ActionDuration_a.Value = 0.0!
        '
        'UpDn_TriggerValue_b
        '
        Me.UpDn_TriggerValue_b.DecimalPlaces = 0
        Me.UpDn_TriggerValue_b.EditEnabled = True
        Me.UpDn_TriggerValue_b.EngUnits = "sec"
        Me.UpDn_TriggerValue_b.Location = New System.Drawing.Point(175, 76)
        Me.UpDn_TriggerValue_b.Maximum = 59.0!
        Me.UpDn_TriggerValue_b.Minimum = 0.0!
        Me.UpDn_TriggerValue_b.MinimumSize = New System.Drawing.Size(20, 20)
        Me.UpDn_TriggerValue_b.Name = "UpDn_TriggerValue_b"
        Me.UpDn_TriggerValue_b.ParameterName = ""
        Me.UpDn_TriggerValue_b.Show_UpDn_Buttons = True
        Me.UpDn_TriggerValue_b.Size = New System.Drawing.Size(111, 26)
        Me.UpDn_TriggerValue_b.TabIndex = 2
        Me.UpDn_TriggerValue_b.Value = 0.0!
        '
        'UpDn_TriggerValue_a
        '
        Me.UpDn_TriggerValue_a.DecimalPlaces = 0
        Me.UpDn_TriggerValue_a.EditEnabled = True
        Me.UpDn_TriggerValue_a.EngUnits = "min"
        Me.UpDn_TriggerValue_a.Location = New System.Drawing.Point(15, 76)
        Me.UpDn_TriggerValue_a.Maximum = 100.0!
        Me.UpDn_TriggerValue_a.Minimum = 0.0!
        Me.UpDn_TriggerValue_a.MinimumSize = New System.Drawing.Size(20, 20)
        Me.UpDn_TriggerValue_a.Name = "UpDn_TriggerValue_a"
        Me.UpDn_TriggerValue_a.ParameterName = ""
        Me.UpDn_TriggerValue_a.Show_UpDn_Buttons = True
        Me.UpDn_TriggerValue_a.Size = New System.Drawing.Size(111, 26)
        Me.UpDn_TriggerValue_a.TabIndex = 2
        Me.UpDn_TriggerValue_a.Value = 0.0!
        '
        'frmRecipeActionsEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(325, 367)
        Me.Controls.Add(Me.Groupbox1)
        Me.Controls.Add(Me.PB_Cancel)
        Me.Controls.Add(Me.PB_Ok)
        Me.Controls.Add(Me.UpDn_TriggerValue_b)
        Me.Controls.Add(Me.UpDn_TriggerValue_a)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CB_Action)
        Me.Controls.Add(Me.CB_Triggertype)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRecipeActionsEdit"
        Me.Text = "Action properties"
        Me.Groupbox1.ResumeLayout(False)
        Me.Groupbox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
