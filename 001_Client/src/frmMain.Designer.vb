<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuItem_File = New System.Windows.Forms.MenuItem()
        Me.MenuItem_Export = New System.Windows.Forms.MenuItem()
        Me.MenuItem_PageSetup = New System.Windows.Forms.MenuItem()
        Me.MenuItem_PrintPreview = New System.Windows.Forms.MenuItem()
        Me.MenuItem_Print = New System.Windows.Forms.MenuItem()
        Me.MenuItem_Exit = New System.Windows.Forms.MenuItem()
        Me.MenuItem_Help = New System.Windows.Forms.MenuItem()
        Me.MenuItem_Diagnostics = New System.Windows.Forms.MenuItem()
        Me.MenuItem_About = New System.Windows.Forms.MenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Tmr_ServerInfo = New System.Windows.Forms.Timer(Me.components)
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem_File, Me.MenuItem_Help})
        '
        'MenuItem_File
        '
        Me.MenuItem_File.Index = 0
        Me.MenuItem_File.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem_Export, Me.MenuItem_PageSetup, Me.MenuItem_PrintPreview, Me.MenuItem_Print, Me.MenuItem_Exit})
        Me.MenuItem_File.Text = "&File"
        '
        'MenuItem_Export
        '
        Me.MenuItem_Export.Index = 0
        Me.MenuItem_Export.Text = "&Export CSV..."
        '
        'MenuItem_PageSetup
        '
        Me.MenuItem_PageSetup.Index = 1
        Me.MenuItem_PageSetup.Text = "Page set&up..."
        '
        'MenuItem_PrintPreview
        '
        Me.MenuItem_PrintPreview.Index = 2
        Me.MenuItem_PrintPreview.Text = "Print pre&view..."
        '
        'MenuItem_Print
        '
        Me.MenuItem_Print.Index = 3
        Me.MenuItem_Print.Text = "&Print..."
        '
        'MenuItem_Exit
        '
        Me.MenuItem_Exit.Index = 4
        Me.MenuItem_Exit.Text = "E&xit"
        '
        'MenuItem_Help
        '
        Me.MenuItem_Help.Index = 1
        Me.MenuItem_Help.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem_Diagnostics, Me.MenuItem_About})
        Me.MenuItem_Help.Text = "&Help"
        '
        'MenuItem_Diagnostics
        '
        Me.MenuItem_Diagnostics.Index = 0
        Me.MenuItem_Diagnostics.Text = "&Diagnostics"
        '
        'MenuItem_About
        '
        Me.MenuItem_About.Index = 1
        Me.MenuItem_About.Text = "&About"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 746)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1024, 22)
        Me.StatusStrip1.TabIndex = 0
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 17)
        '
        'Tmr_ServerInfo
        '
        Me.Tmr_ServerInfo.Interval = 1000
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1024, 768)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Menu = Me.MainMenu1
        Me.Name = "frmMain"
        Me.Text = "Trending (Client)"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem_File As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Export As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_PageSetup As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_PrintPreview As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Print As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Exit As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Help As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Diagnostics As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_About As System.Windows.Forms.MenuItem
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Tmr_ServerInfo As System.Windows.Forms.Timer
End Class
