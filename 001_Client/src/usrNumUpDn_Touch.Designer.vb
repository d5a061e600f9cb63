<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrNumUpDn_Touch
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
        Me.Btn_Dn = New System.Windows.Forms.Button
        Me.Btn_Up = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Btn_Dn
        '
        Me.Btn_Dn.Image = My.Resources.Resources.arrow_dn
        Me.Btn_Dn.Location = New System.Drawing.Point(94, 0)
        Me.Btn_Dn.Name = "Btn_Dn"
        Me.Btn_Dn.Size = New System.Drawing.Size(26, 26)
        Me.Btn_Dn.TabIndex = 2
        Me.Btn_Dn.UseVisualStyleBackColor = True
        '
        'Btn_Up
        '
        Me.Btn_Up.Image = My.Resources.Resources.arrow_up
        Me.Btn_Up.Location = New System.Drawing.Point(69, 0)
        Me.Btn_Up.Name = "Btn_Up"
        Me.Btn_Up.Size = New System.Drawing.Size(26, 26)
        Me.Btn_Up.TabIndex = 2
        Me.Btn_Up.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(69, 26)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'usrNumUpDn_Touch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Btn_Dn)
        Me.Controls.Add(Me.Btn_Up)
        Me.Controls.Add(Me.PictureBox1)
        Me.MinimumSize = New System.Drawing.Size(20, 20)
        Me.Name = "usrNumUpDn_Touch"
        Me.Size = New System.Drawing.Size(121, 26)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Btn_Up As System.Windows.Forms.Button
    Friend WithEvents Btn_Dn As System.Windows.Forms.Button

End Class
