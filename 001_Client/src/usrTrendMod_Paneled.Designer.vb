<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrTrendMod_Paneled
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(usrTrendMod_Paneled))
        Me.SC_Hor = New System.Windows.Forms.SplitContainer
        Me.SC_Ver1 = New System.Windows.Forms.SplitContainer
        Me.TrModPenPanel = New Client.usrTrendPenPanel
        Me.SC_Ver2 = New System.Windows.Forms.SplitContainer
        Me.TrendCore = New Client.usrTrendCore
        Me.TrModEventPanel = New Client.usrTrendEventPanel
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton13 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton7 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton8 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton9 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton11 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton10 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton12 = New System.Windows.Forms.ToolStripButton
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.SC_Hor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SC_Hor.Panel1.SuspendLayout()
        Me.SC_Hor.Panel2.SuspendLayout()
        Me.SC_Hor.SuspendLayout()
        CType(Me.SC_Ver1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SC_Ver1.Panel1.SuspendLayout()
        Me.SC_Ver1.Panel2.SuspendLayout()
        Me.SC_Ver1.SuspendLayout()
        CType(Me.SC_Ver2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SC_Ver2.Panel1.SuspendLayout()
        Me.SC_Ver2.Panel2.SuspendLayout()
        Me.SC_Ver2.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SC_Hor
        '
        resources.ApplyResources(Me.SC_Hor, "SC_Hor")
        Me.SC_Hor.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SC_Hor.Name = "SC_Hor"
        '
        'SC_Hor.Panel1
        '
        Me.SC_Hor.Panel1.Controls.Add(Me.SC_Ver1)
        '
        'SC_Hor.Panel2
        '
        Me.SC_Hor.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.SC_Hor.Panel2.Controls.Add(Me.ToolStrip1)
        '
        'SC_Ver1
        '
        resources.ApplyResources(Me.SC_Ver1, "SC_Ver1")
        Me.SC_Ver1.Name = "SC_Ver1"
        '
        'SC_Ver1.Panel1
        '
        Me.SC_Ver1.Panel1.Controls.Add(Me.TrModPenPanel)
        '
        'SC_Ver1.Panel2
        '
        Me.SC_Ver1.Panel2.Controls.Add(Me.SC_Ver2)
        '
        'TrModPenPanel
        '
        Me.TrModPenPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(236, Byte), Integer))
        resources.ApplyResources(Me.TrModPenPanel, "TrModPenPanel")
        Me.TrModPenPanel.Name = "TrModPenPanel"
        '
        'SC_Ver2
        '
        resources.ApplyResources(Me.SC_Ver2, "SC_Ver2")
        Me.SC_Ver2.Name = "SC_Ver2"
        '
        'SC_Ver2.Panel1
        '
        Me.SC_Ver2.Panel1.Controls.Add(Me.TrendCore)
        '
        'SC_Ver2.Panel2
        '
        Me.SC_Ver2.Panel2.Controls.Add(Me.TrModEventPanel)
        '
        'TrendCore
        '
        Me.TrendCore.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(236, Byte), Integer))
        resources.ApplyResources(Me.TrendCore, "TrendCore")
        Me.TrendCore.FuturePredictionPerc = 0.0!
        Me.TrendCore.Name = "TrendCore"
        Me.TrendCore.TimeAxisOffset = New Date(CType(0, Long))
        Me.TrendCore.TimingModus = Client.clsTrendPen.tTimingModus.Historical
        Me.TrendCore.TrendCursor_Comment = Nothing
        Me.TrendCore.TrendCursor_On = False
        Me.TrendCore.TrendCursor_Time = New Date(CType(0, Long))
        '
        'TrModEventPanel
        '
        Me.TrModEventPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(236, Byte), Integer))
        resources.ApplyResources(Me.TrModEventPanel, "TrModEventPanel")
        Me.TrModEventPanel.Name = "TrModEventPanel"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(236, Byte), Integer))
        resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripButton13, Me.ToolStripButton2, Me.ToolStripButton3, Me.ToolStripButton4, Me.ToolStripButton5, Me.ToolStripButton6, Me.ToolStripButton7, Me.ToolStripButton8, Me.ToolStripButton9, Me.ToolStripButton11, Me.ToolStripButton10, Me.ToolStripButton12})
        Me.ToolStrip1.Name = "ToolStrip1"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = Global.Client.My.Resources.Resources.icon_list_32
        resources.ApplyResources(Me.ToolStripButton1, "ToolStripButton1")
        Me.ToolStripButton1.Name = "ToolStripButton1"
        '
        'ToolStripButton13
        '
        resources.ApplyResources(Me.ToolStripButton13, "ToolStripButton13")
        Me.ToolStripButton13.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton13.Image = Global.Client.My.Resources.Resources.icon_folder_search_32
        Me.ToolStripButton13.Name = "ToolStripButton13"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = Global.Client.My.Resources.Resources.icon_zoom_in_32
        resources.ApplyResources(Me.ToolStripButton2, "ToolStripButton2")
        Me.ToolStripButton2.Name = "ToolStripButton2"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = Global.Client.My.Resources.Resources.icon_zoom_out_32
        resources.ApplyResources(Me.ToolStripButton3, "ToolStripButton3")
        Me.ToolStripButton3.Name = "ToolStripButton3"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton4.Image = Global.Client.My.Resources.Resources.icon_backward
        resources.ApplyResources(Me.ToolStripButton4, "ToolStripButton4")
        Me.ToolStripButton4.Name = "ToolStripButton4"
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton5.Image = Global.Client.My.Resources.Resources.icon_backward_1
        resources.ApplyResources(Me.ToolStripButton5, "ToolStripButton5")
        Me.ToolStripButton5.Name = "ToolStripButton5"
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton6.Image = Global.Client.My.Resources.Resources.icon_forward_1
        resources.ApplyResources(Me.ToolStripButton6, "ToolStripButton6")
        Me.ToolStripButton6.Name = "ToolStripButton6"
        '
        'ToolStripButton7
        '
        Me.ToolStripButton7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton7.Image = Global.Client.My.Resources.Resources.icon_forward
        resources.ApplyResources(Me.ToolStripButton7, "ToolStripButton7")
        Me.ToolStripButton7.Name = "ToolStripButton7"
        '
        'ToolStripButton8
        '
        Me.ToolStripButton8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton8.Image = Global.Client.My.Resources.Resources.icon_time
        resources.ApplyResources(Me.ToolStripButton8, "ToolStripButton8")
        Me.ToolStripButton8.Name = "ToolStripButton8"
        '
        'ToolStripButton9
        '
        Me.ToolStripButton9.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton9.Image = Global.Client.My.Resources.Resources.icon_cursor
        resources.ApplyResources(Me.ToolStripButton9, "ToolStripButton9")
        Me.ToolStripButton9.Name = "ToolStripButton9"
        '
        'ToolStripButton11
        '
        Me.ToolStripButton11.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton11.Image = Global.Client.My.Resources.Resources.icon_keyboard
        resources.ApplyResources(Me.ToolStripButton11, "ToolStripButton11")
        Me.ToolStripButton11.Name = "ToolStripButton11"
        '
        'ToolStripButton10
        '
        Me.ToolStripButton10.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton10.Image = Global.Client.My.Resources.Resources.icon_events
        resources.ApplyResources(Me.ToolStripButton10, "ToolStripButton10")
        Me.ToolStripButton10.Name = "ToolStripButton10"
        '
        'ToolStripButton12
        '
        Me.ToolStripButton12.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.ToolStripButton12, "ToolStripButton12")
        Me.ToolStripButton12.Name = "ToolStripButton12"
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'Timer2
        '
        Me.Timer2.Enabled = True
        Me.Timer2.Interval = 8000
        '
        'usrTrendMod_Paneled
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SC_Hor)
        Me.Name = "usrTrendMod_Paneled"
        Me.SC_Hor.Panel1.ResumeLayout(False)
        Me.SC_Hor.Panel2.ResumeLayout(False)
        Me.SC_Hor.Panel2.PerformLayout()
        CType(Me.SC_Hor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SC_Hor.ResumeLayout(False)
        Me.SC_Ver1.Panel1.ResumeLayout(False)
        Me.SC_Ver1.Panel2.ResumeLayout(False)
        CType(Me.SC_Ver1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SC_Ver1.ResumeLayout(False)
        Me.SC_Ver2.Panel1.ResumeLayout(False)
        Me.SC_Ver2.Panel2.ResumeLayout(False)
        CType(Me.SC_Ver2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SC_Ver2.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SC_Hor As System.Windows.Forms.SplitContainer
    Friend WithEvents SC_Ver1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SC_Ver2 As System.Windows.Forms.SplitContainer
    Friend WithEvents TrModPenPanel As Client.usrTrendPenPanel
    Friend WithEvents TrendCore As Client.usrTrendCore
    Friend WithEvents TrModEventPanel As Client.usrTrendEventPanel
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton6 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton7 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton8 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton9 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton10 As System.Windows.Forms.ToolStripButton
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ToolStripButton11 As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents ToolStripButton13 As System.Windows.Forms.ToolStripButton
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents ToolStripButton12 As System.Windows.Forms.ToolStripButton

End Class
