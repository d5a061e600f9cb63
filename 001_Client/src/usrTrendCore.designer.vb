<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrTrendCore
 Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
 Private components As System.ComponentModel.IContainer

    Friend WithEvents PB1 As System.Windows.Forms.PictureBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
   Private Sub InitializeComponent()
 Me.PB1 = New System.Windows.Forms.PictureBox
 CType(Me.PB1, System.ComponentModel.ISupportInitialize).BeginInit()
 Me.SuspendLayout()
 '
 'PB1
 '
 Me.PB1.BackColor = System.Drawing.Color.White
 Me.PB1.Location = New System.Drawing.Point(8, 16)
 Me.PB1.Name = "PB1"
 Me.PB1.Size = New System.Drawing.Size(224, 160)
 Me.PB1.TabIndex = 0
 Me.PB1.TabStop = False
 '
 'usrTrendCore
 '
 Me.Controls.Add(Me.PB1)
 Me.Name = "usrTrendCore"
 Me.Size = New System.Drawing.Size(248, 192)
 CType(Me.PB1, System.ComponentModel.ISupportInitialize).EndInit()
 Me.ResumeLayout(False)

 End Sub

End Class
