<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLabelInsert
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
        Me.LB_Labels = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CB_Trend = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NUD_Indicator = New System.Windows.Forms.NumericUpDown()
        Me.CHK_Prefix = New System.Windows.Forms.CheckBox()
        Me.BT_Add = New System.Windows.Forms.Button()
        Me.BT_Remove = New System.Windows.Forms.Button()
        Me.BT_OK = New System.Windows.Forms.Button()
        Me.BT_Cancel = New System.Windows.Forms.Button()
        CType(Me.NUD_Indicator, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LB_Labels
        '
        Me.LB_Labels.Location = New System.Drawing.Point(12, 12)
        Me.LB_Labels.Name = "LB_Labels"
        Me.LB_Labels.Size = New System.Drawing.Size(200, 212)
        Me.LB_Labels.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(224, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Trend"
        '
        'CB_Trend
        '
        Me.CB_Trend.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_Trend.Location = New System.Drawing.Point(224, 28)
        Me.CB_Trend.Name = "CB_Trend"
        Me.CB_Trend.Size = New System.Drawing.Size(200, 21)
        Me.CB_Trend.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(224, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Indicator ID"
        '
        'NUD_Indicator
        '
        Me.NUD_Indicator.Location = New System.Drawing.Point(224, 76)
        Me.NUD_Indicator.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.NUD_Indicator.Name = "NUD_Indicator"
        Me.NUD_Indicator.Size = New System.Drawing.Size(80, 20)
        Me.NUD_Indicator.TabIndex = 4
        '
        'CHK_Prefix
        '
        Me.CHK_Prefix.AutoSize = True
        Me.CHK_Prefix.Location = New System.Drawing.Point(224, 108)
        Me.CHK_Prefix.Name = "CHK_Prefix"
        Me.CHK_Prefix.Size = New System.Drawing.Size(110, 17)
        Me.CHK_Prefix.TabIndex = 5
        Me.CHK_Prefix.Text = "Show description"
        Me.CHK_Prefix.UseVisualStyleBackColor = True
        '
        'BT_Add
        '
        Me.BT_Add.Location = New System.Drawing.Point(224, 136)
        Me.BT_Add.Name = "BT_Add"
        Me.BT_Add.Size = New System.Drawing.Size(96, 30)
        Me.BT_Add.TabIndex = 6
        Me.BT_Add.Text = "Add"
        Me.BT_Add.UseVisualStyleBackColor = True
        '
        'BT_Remove
        '
        Me.BT_Remove.Location = New System.Drawing.Point(328, 136)
        Me.BT_Remove.Name = "BT_Remove"
        Me.BT_Remove.Size = New System.Drawing.Size(96, 30)
        Me.BT_Remove.TabIndex = 7
        Me.BT_Remove.Text = "Remove"
        Me.BT_Remove.UseVisualStyleBackColor = True
        '
        'BT_OK
        '
        Me.BT_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BT_OK.Location = New System.Drawing.Point(224, 194)
        Me.BT_OK.Name = "BT_OK"
        Me.BT_OK.Size = New System.Drawing.Size(96, 30)
        Me.BT_OK.TabIndex = 8
        Me.BT_OK.Text = "OK"
        Me.BT_OK.UseVisualStyleBackColor = True
        '
        'BT_Cancel
        '
        Me.BT_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BT_Cancel.Location = New System.Drawing.Point(328, 194)
        Me.BT_Cancel.Name = "BT_Cancel"
        Me.BT_Cancel.Size = New System.Drawing.Size(96, 30)
        Me.BT_Cancel.TabIndex = 9
        Me.BT_Cancel.Text = "Cancel"
        Me.BT_Cancel.UseVisualStyleBackColor = True
        '
        'frmLabelInsert
        '
        Me.AcceptButton = Me.BT_OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BT_Cancel
        Me.ClientSize = New System.Drawing.Size(436, 236)
        Me.Controls.Add(Me.BT_Cancel)
        Me.Controls.Add(Me.BT_OK)
        Me.Controls.Add(Me.BT_Remove)
        Me.Controls.Add(Me.BT_Add)
        Me.Controls.Add(Me.CHK_Prefix)
        Me.Controls.Add(Me.NUD_Indicator)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CB_Trend)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LB_Labels)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLabelInsert"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Labels"
        CType(Me.NUD_Indicator, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LB_Labels As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CB_Trend As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents NUD_Indicator As System.Windows.Forms.NumericUpDown
    Friend WithEvents CHK_Prefix As System.Windows.Forms.CheckBox
    Friend WithEvents BT_Add As System.Windows.Forms.Button
    Friend WithEvents BT_Remove As System.Windows.Forms.Button
    Friend WithEvents BT_OK As System.Windows.Forms.Button
    Friend WithEvents BT_Cancel As System.Windows.Forms.Button
End Class
