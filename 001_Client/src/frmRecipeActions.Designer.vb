<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRecipeActions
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
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Time (m:ss)", "4:34", "Open Discharge Valve"}, -1)
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Bean temperature", "150°C", "Start cooling fan"}, -1)
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.PB_Ok = New System.Windows.Forms.Button()
        Me.PB_Cancel = New System.Windows.Forms.Button()
        Me.PB_Edit = New System.Windows.Forms.Button()
        Me.PB_Delete = New System.Windows.Forms.Button()
        Me.PB_New = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.ListView1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView1.FullRowSelect = True
        Me.ListView1.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2})
        Me.ListView1.Location = New System.Drawing.Point(12, 12)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(632, 305)
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Triggertype"
        Me.ColumnHeader1.Width = 150
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Triggervalue"
        Me.ColumnHeader2.Width = 105
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Action"
        Me.ColumnHeader3.Width = 240
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Duration"
        Me.ColumnHeader4.Width = 98
        '
        'PB_Ok
        '
        Me.PB_Ok.Location = New System.Drawing.Point(569, 335)
        Me.PB_Ok.Name = "PB_Ok"
        Me.PB_Ok.Size = New System.Drawing.Size(75, 66)
        Me.PB_Ok.TabIndex = 7
        Me.PB_Ok.Text = "Ok"
        Me.PB_Ok.UseVisualStyleBackColor = True
        '
        'PB_Cancel
        '
        Me.PB_Cancel.Image = My.Resources.Resources.icon_cancel
        Me.PB_Cancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.PB_Cancel.Location = New System.Drawing.Point(450, 335)
        Me.PB_Cancel.Name = "PB_Cancel"
        Me.PB_Cancel.Size = New System.Drawing.Size(113, 66)
        Me.PB_Cancel.TabIndex = 7
        Me.PB_Cancel.Text = "Cancel"
        Me.PB_Cancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.PB_Cancel.UseVisualStyleBackColor = True
        '
        'PB_Edit
        '
        Me.PB_Edit.Image = My.Resources.Resources.icon_edit_45x45
        Me.PB_Edit.Location = New System.Drawing.Point(93, 335)
        Me.PB_Edit.Name = "PB_Edit"
        Me.PB_Edit.Size = New System.Drawing.Size(75, 66)
        Me.PB_Edit.TabIndex = 5
        Me.PB_Edit.UseVisualStyleBackColor = True
        '
        'PB_Delete
        '
        Me.PB_Delete.Image = My.Resources.Resources.icon_cross
        Me.PB_Delete.Location = New System.Drawing.Point(174, 335)
        Me.PB_Delete.Name = "PB_Delete"
        Me.PB_Delete.Size = New System.Drawing.Size(75, 66)
        Me.PB_Delete.TabIndex = 1
        Me.PB_Delete.UseVisualStyleBackColor = True
        '
        'PB_New
        '
        Me.PB_New.Image = My.Resources.Resources.Zoom_In_Opage
        Me.PB_New.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.PB_New.Location = New System.Drawing.Point(12, 335)
        Me.PB_New.Name = "PB_New"
        Me.PB_New.Size = New System.Drawing.Size(75, 66)
        Me.PB_New.TabIndex = 1
        Me.PB_New.Text = "New..."
        Me.PB_New.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.PB_New.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'frmRecipeActions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(656, 409)
        Me.Controls.Add(Me.PB_Cancel)
        Me.Controls.Add(Me.PB_Ok)
        Me.Controls.Add(Me.PB_Edit)
        Me.Controls.Add(Me.PB_Delete)
        Me.Controls.Add(Me.PB_New)
        Me.Controls.Add(Me.ListView1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRecipeActions"
        Me.Text = "Actions"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents PB_New As System.Windows.Forms.Button
    Friend WithEvents PB_Delete As System.Windows.Forms.Button
    Friend WithEvents PB_Edit As System.Windows.Forms.Button
    Friend WithEvents PB_Ok As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents PB_Cancel As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
