Option Strict On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStopWatch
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.LB_Elapsed = New System.Windows.Forms.Label()
        Me.BT_Start = New System.Windows.Forms.Button()
        Me.BT_Stop = New System.Windows.Forms.Button()
        Me.BT_Reset = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'LB_Elapsed
        '
        Me.LB_Elapsed.Font = New System.Drawing.Font("Arial", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LB_Elapsed.Location = New System.Drawing.Point(12, 9)
        Me.LB_Elapsed.Name = "LB_Elapsed"
        Me.LB_Elapsed.Size = New System.Drawing.Size(300, 60)
        Me.LB_Elapsed.TabIndex = 0
        Me.LB_Elapsed.Text = "00:00:00.0"
        Me.LB_Elapsed.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BT_Start
        '
        Me.BT_Start.Location = New System.Drawing.Point(12, 80)
        Me.BT_Start.Name = "BT_Start"
        Me.BT_Start.Size = New System.Drawing.Size(92, 45)
        Me.BT_Start.TabIndex = 1
        Me.BT_Start.Text = "Start"
        Me.BT_Start.UseVisualStyleBackColor = True
        '
        'BT_Stop
        '
        Me.BT_Stop.Location = New System.Drawing.Point(116, 80)
        Me.BT_Stop.Name = "BT_Stop"
        Me.BT_Stop.Size = New System.Drawing.Size(92, 45)
        Me.BT_Stop.TabIndex = 2
        Me.BT_Stop.Text = "Stop"
        Me.BT_Stop.UseVisualStyleBackColor = True
        '
        'BT_Reset
        '
        Me.BT_Reset.Location = New System.Drawing.Point(220, 80)
        Me.BT_Reset.Name = "BT_Reset"
        Me.BT_Reset.Size = New System.Drawing.Size(92, 45)
        Me.BT_Reset.TabIndex = 3
        Me.BT_Reset.Text = "Reset"
        Me.BT_Reset.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 100
        '
        'frmStopWatch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(324, 137)
        Me.Controls.Add(Me.BT_Reset)
        Me.Controls.Add(Me.BT_Stop)
        Me.Controls.Add(Me.BT_Start)
        Me.Controls.Add(Me.LB_Elapsed)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStopWatch"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Stopwatch"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LB_Elapsed As System.Windows.Forms.Label
    Friend WithEvents BT_Start As System.Windows.Forms.Button
    Friend WithEvents BT_Stop As System.Windows.Forms.Button
    Friend WithEvents BT_Reset As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
