<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrTrendPenPanel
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
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Public WithEvents LB_Pens As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(usrTrendPenPanel))
        Me.LB_Pens = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SuspendLayout()
        '
        'LB_Pens
        '
        Me.LB_Pens.CheckBoxes = True
        Me.LB_Pens.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.LB_Pens.FullRowSelect = True
        Me.LB_Pens.Items.AddRange(New System.Windows.Forms.ListViewItem() {CType(resources.GetObject("LB_Pens.Items"), System.Windows.Forms.ListViewItem)})
        resources.ApplyResources(Me.LB_Pens, "LB_Pens")
        Me.LB_Pens.MultiSelect = False
        Me.LB_Pens.Name = "LB_Pens"
        Me.LB_Pens.UseCompatibleStateImageBehavior = False
        Me.LB_Pens.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        resources.ApplyResources(Me.ColumnHeader1, "ColumnHeader1")
        '
        'ColumnHeader2
        '
        resources.ApplyResources(Me.ColumnHeader2, "ColumnHeader2")
        '
        'usrTrendPenPanel
        '
        Me.Controls.Add(Me.LB_Pens)
        Me.Name = "usrTrendPenPanel"
        resources.ApplyResources(Me, "$this")
        Me.ResumeLayout(False)

    End Sub
End Class
