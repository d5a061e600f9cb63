<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrRoasterSettings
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
        Me.LB_Temp_Setp = New System.Windows.Forms.Label()
        Me.LB_Power_Setp = New System.Windows.Forms.Label()
        Me.LB_Drum_Setp = New System.Windows.Forms.Label()
        Me.LB_ExhaustFan_Setp = New System.Windows.Forms.Label()
        Me.LB_IntakeValve = New System.Windows.Forms.Label()
        Me.LB_DischargeValve = New System.Windows.Forms.Label()
        Me.TB_Edit = New System.Windows.Forms.TextBox()
        Me.SettingsRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.SendDelayTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ResponseTimer = New System.Windows.Forms.Timer(Me.components)
        Me.BAR_DrumPressure = New System.Windows.Forms.ProgressBar()
        Me.LB_DrumPressure1 = New System.Windows.Forms.Label()
        Me.LB_DrumPressure2 = New System.Windows.Forms.Label()
        Me.ErrorRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.ErrorScroll_Next = New System.Windows.Forms.Timer(Me.components)
        Me.TB_Status = New System.Windows.Forms.TextBox()
        Me.LB_ActPower1 = New System.Windows.Forms.Label()
        Me.BAR_ActPower = New System.Windows.Forms.ProgressBar()
        Me.LB_ActPower2 = New System.Windows.Forms.Label()
        Me.ClickAndHold = New System.Windows.Forms.Timer(Me.components)
        Me.ClickRepeatInterval = New System.Windows.Forms.Timer(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LB_RemainAct = New System.Windows.Forms.Label()
        Me.LB_BeanAct = New System.Windows.Forms.Label()
        Me.LB_AirAct = New System.Windows.Forms.Label()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.BT_DischargeValve = New System.Windows.Forms.Button()
        Me.BT_IntakeValve = New System.Windows.Forms.Button()
        Me.BT_Drum_Setp = New System.Windows.Forms.Button()
        Me.BT_ExhaustFan_Setp = New System.Windows.Forms.Button()
        Me.BT_Power_Setp = New System.Windows.Forms.Button()
        Me.BT_Temp_Setp = New System.Windows.Forms.Button()
        Me.BT_ValueUp = New System.Windows.Forms.Button()
        Me.BT_ValueDown = New System.Windows.Forms.Button()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.LB_RoRAct = New System.Windows.Forms.Label()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.LB_Temp_Offset = New System.Windows.Forms.Label()
        Me.LB_Power_Offset = New System.Windows.Forms.Label()
        Me.LB_Drumspeed_Offset = New System.Windows.Forms.Label()
        Me.LB_DrumPressure_Offset = New System.Windows.Forms.Label()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LB_Temp_Setp
        '
        Me.LB_Temp_Setp.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LB_Temp_Setp.ForeColor = System.Drawing.Color.Gray
        Me.LB_Temp_Setp.Location = New System.Drawing.Point(173, 73)
        Me.LB_Temp_Setp.Name = "LB_Temp_Setp"
        Me.LB_Temp_Setp.Size = New System.Drawing.Size(59, 22)
        Me.LB_Temp_Setp.TabIndex = 8
        Me.LB_Temp_Setp.Text = "x.xx C"
        Me.LB_Temp_Setp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LB_Power_Setp
        '
        Me.LB_Power_Setp.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LB_Power_Setp.ForeColor = System.Drawing.Color.Gray
        Me.LB_Power_Setp.Location = New System.Drawing.Point(235, 73)
        Me.LB_Power_Setp.Name = "LB_Power_Setp"
        Me.LB_Power_Setp.Size = New System.Drawing.Size(59, 22)
        Me.LB_Power_Setp.TabIndex = 8
        Me.LB_Power_Setp.Text = "x.xx %"
        Me.LB_Power_Setp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LB_Drum_Setp
        '
        Me.LB_Drum_Setp.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LB_Drum_Setp.ForeColor = System.Drawing.Color.Gray
        Me.LB_Drum_Setp.Location = New System.Drawing.Point(297, 73)
        Me.LB_Drum_Setp.Name = "LB_Drum_Setp"
        Me.LB_Drum_Setp.Size = New System.Drawing.Size(59, 22)
        Me.LB_Drum_Setp.TabIndex = 8
        Me.LB_Drum_Setp.Text = "x.xx %"
        Me.LB_Drum_Setp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LB_ExhaustFan_Setp
        '
        Me.LB_ExhaustFan_Setp.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LB_ExhaustFan_Setp.ForeColor = System.Drawing.Color.Gray
        Me.LB_ExhaustFan_Setp.Location = New System.Drawing.Point(359, 73)
        Me.LB_ExhaustFan_Setp.Name = "LB_ExhaustFan_Setp"
        Me.LB_ExhaustFan_Setp.Size = New System.Drawing.Size(59, 22)
        Me.LB_ExhaustFan_Setp.TabIndex = 8
        Me.LB_ExhaustFan_Setp.Text = "x.xx Hz"
        Me.LB_ExhaustFan_Setp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LB_IntakeValve
        '
        Me.LB_IntakeValve.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LB_IntakeValve.ForeColor = System.Drawing.Color.Gray
        Me.LB_IntakeValve.Location = New System.Drawing.Point(560, 80)
        Me.LB_IntakeValve.Name = "LB_IntakeValve"
        Me.LB_IntakeValve.Size = New System.Drawing.Size(59, 22)
        Me.LB_IntakeValve.TabIndex = 8
        Me.LB_IntakeValve.Text = "closed"
        Me.LB_IntakeValve.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LB_DischargeValve
        '
        Me.LB_DischargeValve.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LB_DischargeValve.ForeColor = System.Drawing.Color.Gray
        Me.LB_DischargeValve.Location = New System.Drawing.Point(622, 80)
        Me.LB_DischargeValve.Name = "LB_DischargeValve"
        Me.LB_DischargeValve.Size = New System.Drawing.Size(59, 22)
        Me.LB_DischargeValve.TabIndex = 8
        Me.LB_DischargeValve.Text = "closed"
        Me.LB_DischargeValve.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TB_Edit
        '
        Me.TB_Edit.BackColor = System.Drawing.SystemColors.Window
        Me.TB_Edit.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_Edit.Location = New System.Drawing.Point(687, 48)
        Me.TB_Edit.Name = "TB_Edit"
        Me.TB_Edit.ReadOnly = True
        Me.TB_Edit.Size = New System.Drawing.Size(53, 22)
        Me.TB_Edit.TabIndex = 10
        Me.TB_Edit.Text = "x.xx C"
        Me.TB_Edit.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TB_Edit.Visible = False
        '
        'SettingsRefresh
        '
        Me.SettingsRefresh.Enabled = True
        '
        'SendDelayTimer
        '
        Me.SendDelayTimer.Interval = 1500
        '
        'ResponseTimer
        '
        Me.ResponseTimer.Interval = 1500
        '
        'BAR_DrumPressure
        '
        Me.BAR_DrumPressure.ForeColor = System.Drawing.Color.Green
        Me.BAR_DrumPressure.Location = New System.Drawing.Point(177, 150)
        Me.BAR_DrumPressure.Name = "BAR_DrumPressure"
        Me.BAR_DrumPressure.Size = New System.Drawing.Size(144, 8)
        Me.BAR_DrumPressure.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.BAR_DrumPressure.TabIndex = 12
        Me.BAR_DrumPressure.Value = 33
        '
        'LB_DrumPressure1
        '
        Me.LB_DrumPressure1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LB_DrumPressure1.ForeColor = System.Drawing.Color.Gray
        Me.LB_DrumPressure1.Location = New System.Drawing.Point(174, 135)
        Me.LB_DrumPressure1.Name = "LB_DrumPressure1"
        Me.LB_DrumPressure1.Size = New System.Drawing.Size(82, 13)
        Me.LB_DrumPressure1.TabIndex = 13
        Me.LB_DrumPressure1.Text = "Airflow"
        '
        'LB_DrumPressure2
        '
        Me.LB_DrumPressure2.ForeColor = System.Drawing.Color.Gray
        Me.LB_DrumPressure2.Location = New System.Drawing.Point(283, 135)
        Me.LB_DrumPressure2.Name = "LB_DrumPressure2"
        Me.LB_DrumPressure2.Size = New System.Drawing.Size(38, 13)
        Me.LB_DrumPressure2.TabIndex = 14
        Me.LB_DrumPressure2.Text = "xxx Pa"
        '
        'ErrorRefresh
        '
        Me.ErrorRefresh.Enabled = True
        Me.ErrorRefresh.Interval = 1000
        '
        'ErrorScroll_Next
        '
        Me.ErrorScroll_Next.Enabled = True
        Me.ErrorScroll_Next.Interval = 3000
        '
        'TB_Status
        '
        Me.TB_Status.BackColor = System.Drawing.Color.Gray
        Me.TB_Status.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TB_Status.Cursor = System.Windows.Forms.Cursors.Default
        Me.TB_Status.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_Status.ForeColor = System.Drawing.Color.Silver
        Me.TB_Status.Location = New System.Drawing.Point(177, 115)
        Me.TB_Status.Name = "TB_Status"
        Me.TB_Status.Size = New System.Drawing.Size(303, 15)
        Me.TB_Status.TabIndex = 11
        Me.TB_Status.Text = "[Status]"
        Me.TB_Status.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TB_Status.Visible = False
        '
        'LB_ActPower1
        '
        Me.LB_ActPower1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LB_ActPower1.ForeColor = System.Drawing.Color.Gray
        Me.LB_ActPower1.Location = New System.Drawing.Point(333, 135)
        Me.LB_ActPower1.Name = "LB_ActPower1"
        Me.LB_ActPower1.Size = New System.Drawing.Size(39, 13)
        Me.LB_ActPower1.TabIndex = 13
        Me.LB_ActPower1.Text = "Power"
        '
        'BAR_ActPower
        '
        Me.BAR_ActPower.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BAR_ActPower.Location = New System.Drawing.Point(336, 150)
        Me.BAR_ActPower.Name = "BAR_ActPower"
        Me.BAR_ActPower.Size = New System.Drawing.Size(144, 8)
        Me.BAR_ActPower.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.BAR_ActPower.TabIndex = 12
        Me.BAR_ActPower.Value = 33
        '
        'LB_ActPower2
        '
        Me.LB_ActPower2.ForeColor = System.Drawing.Color.Gray
        Me.LB_ActPower2.Location = New System.Drawing.Point(447, 135)
        Me.LB_ActPower2.Name = "LB_ActPower2"
        Me.LB_ActPower2.Size = New System.Drawing.Size(33, 13)
        Me.LB_ActPower2.TabIndex = 14
        Me.LB_ActPower2.Text = "xxx %"
        '
        'ClickAndHold
        '
        Me.ClickAndHold.Interval = 1000
        '
        'ClickRepeatInterval
        '
        Me.ClickRepeatInterval.Interval = 200
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.ForeColor = System.Drawing.Color.Gray
        Me.Label1.Location = New System.Drawing.Point(39, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 25)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Air"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label2.ForeColor = System.Drawing.Color.Gray
        Me.Label2.Location = New System.Drawing.Point(39, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 25)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Beans"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.Color.Gray
        Me.Label3.Location = New System.Drawing.Point(39, 100)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(69, 25)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Rem/Ex"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LB_RemainAct
        '
        Me.LB_RemainAct.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LB_RemainAct.ForeColor = System.Drawing.Color.Gray
        Me.LB_RemainAct.Location = New System.Drawing.Point(114, 100)
        Me.LB_RemainAct.Name = "LB_RemainAct"
        Me.LB_RemainAct.Size = New System.Drawing.Size(56, 25)
        Me.LB_RemainAct.TabIndex = 8
        Me.LB_RemainAct.Text = "00:00"
        Me.LB_RemainAct.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LB_BeanAct
        '
        Me.LB_BeanAct.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LB_BeanAct.ForeColor = System.Drawing.Color.Gray
        Me.LB_BeanAct.Location = New System.Drawing.Point(114, 38)
        Me.LB_BeanAct.Name = "LB_BeanAct"
        Me.LB_BeanAct.Size = New System.Drawing.Size(56, 25)
        Me.LB_BeanAct.TabIndex = 8
        Me.LB_BeanAct.Text = "000 C"
        Me.LB_BeanAct.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LB_AirAct
        '
        Me.LB_AirAct.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LB_AirAct.ForeColor = System.Drawing.Color.Gray
        Me.LB_AirAct.Location = New System.Drawing.Point(114, 7)
        Me.LB_AirAct.Name = "LB_AirAct"
        Me.LB_AirAct.Size = New System.Drawing.Size(56, 25)
        Me.LB_AirAct.TabIndex = 8
        Me.LB_AirAct.Text = "000 C"
        Me.LB_AirAct.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = My.Resources.Resources.icon_finish_25x25
        Me.PictureBox3.Location = New System.Drawing.Point(8, 100)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(25, 25)
        Me.PictureBox3.TabIndex = 16
        Me.PictureBox3.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.icon_bean_25x25
        Me.PictureBox2.Location = New System.Drawing.Point(8, 38)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(25, 25)
        Me.PictureBox2.TabIndex = 15
        Me.PictureBox2.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.icon_air_25x25
        Me.PictureBox1.Location = New System.Drawing.Point(8, 7)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(25, 25)
        Me.PictureBox1.TabIndex = 15
        Me.PictureBox1.TabStop = False
        '
        'BT_DischargeValve
        '
        Me.BT_DischargeValve.BackColor = System.Drawing.Color.Silver
        Me.BT_DischargeValve.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BT_DischargeValve.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BT_DischargeValve.Image = My.Resources.Resources.Discharge
        Me.BT_DischargeValve.Location = New System.Drawing.Point(625, 21)
        Me.BT_DischargeValve.Name = "BT_DischargeValve"
        Me.BT_DischargeValve.Size = New System.Drawing.Size(56, 56)
        Me.BT_DischargeValve.TabIndex = 9
        Me.BT_DischargeValve.UseVisualStyleBackColor = False
        '
        'BT_IntakeValve
        '
        Me.BT_IntakeValve.BackColor = System.Drawing.Color.Silver
        Me.BT_IntakeValve.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BT_IntakeValve.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BT_IntakeValve.Image = My.Resources.Resources.Intake
        Me.BT_IntakeValve.Location = New System.Drawing.Point(563, 22)
        Me.BT_IntakeValve.Name = "BT_IntakeValve"
        Me.BT_IntakeValve.Size = New System.Drawing.Size(56, 55)
        Me.BT_IntakeValve.TabIndex = 9
        Me.BT_IntakeValve.UseVisualStyleBackColor = False
        '
        'BT_Drum_Setp
        '
        Me.BT_Drum_Setp.AutoSize = True
        Me.BT_Drum_Setp.BackColor = System.Drawing.SystemColors.Control
        Me.BT_Drum_Setp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BT_Drum_Setp.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.BT_Drum_Setp.Image = My.Resources.Resources.DrumSpeed
        Me.BT_Drum_Setp.Location = New System.Drawing.Point(300, 14)
        Me.BT_Drum_Setp.Name = "BT_Drum_Setp"
        Me.BT_Drum_Setp.Size = New System.Drawing.Size(56, 56)
        Me.BT_Drum_Setp.TabIndex = 9
        Me.BT_Drum_Setp.UseVisualStyleBackColor = False
        '
        'BT_ExhaustFan_Setp
        '
        Me.BT_ExhaustFan_Setp.BackColor = System.Drawing.SystemColors.Control
        Me.BT_ExhaustFan_Setp.Enabled = False
        Me.BT_ExhaustFan_Setp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BT_ExhaustFan_Setp.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.BT_ExhaustFan_Setp.Image = My.Resources.Resources.icon_fanspeed_45
        Me.BT_ExhaustFan_Setp.Location = New System.Drawing.Point(362, 14)
        Me.BT_ExhaustFan_Setp.Name = "BT_ExhaustFan_Setp"
        Me.BT_ExhaustFan_Setp.Size = New System.Drawing.Size(56, 56)
        Me.BT_ExhaustFan_Setp.TabIndex = 9
        Me.BT_ExhaustFan_Setp.UseVisualStyleBackColor = False
        '
        'BT_Power_Setp
        '
        Me.BT_Power_Setp.BackColor = System.Drawing.SystemColors.Control
        Me.BT_Power_Setp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BT_Power_Setp.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.BT_Power_Setp.Image = My.Resources.Resources.icon_burner_45
        Me.BT_Power_Setp.Location = New System.Drawing.Point(238, 14)
        Me.BT_Power_Setp.Name = "BT_Power_Setp"
        Me.BT_Power_Setp.Size = New System.Drawing.Size(56, 56)
        Me.BT_Power_Setp.TabIndex = 9
        Me.BT_Power_Setp.UseVisualStyleBackColor = False
        '
        'BT_Temp_Setp
        '
        Me.BT_Temp_Setp.BackColor = System.Drawing.SystemColors.Control
        Me.BT_Temp_Setp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BT_Temp_Setp.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.BT_Temp_Setp.Image = My.Resources.Resources.icon_tempature_45
        Me.BT_Temp_Setp.Location = New System.Drawing.Point(176, 14)
        Me.BT_Temp_Setp.Name = "BT_Temp_Setp"
        Me.BT_Temp_Setp.Size = New System.Drawing.Size(56, 56)
        Me.BT_Temp_Setp.TabIndex = 9
        Me.BT_Temp_Setp.UseVisualStyleBackColor = False
        '
        'BT_ValueUp
        '
        Me.BT_ValueUp.AutoSize = True
        Me.BT_ValueUp.FlatAppearance.BorderSize = 0
        Me.BT_ValueUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BT_ValueUp.Image = My.Resources.Resources.icon_arrow_up_45
        Me.BT_ValueUp.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.BT_ValueUp.Location = New System.Drawing.Point(424, 0)
        Me.BT_ValueUp.Name = "BT_ValueUp"
        Me.BT_ValueUp.Size = New System.Drawing.Size(56, 56)
        Me.BT_ValueUp.TabIndex = 7
        Me.BT_ValueUp.UseVisualStyleBackColor = True
        '
        'BT_ValueDown
        '
        Me.BT_ValueDown.AutoSize = True
        Me.BT_ValueDown.FlatAppearance.BorderSize = 0
        Me.BT_ValueDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BT_ValueDown.Image = My.Resources.Resources.icon_arrow_down_45
        Me.BT_ValueDown.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.BT_ValueDown.Location = New System.Drawing.Point(424, 59)
        Me.BT_ValueDown.Name = "BT_ValueDown"
        Me.BT_ValueDown.Size = New System.Drawing.Size(56, 56)
        Me.BT_ValueDown.TabIndex = 6
        Me.BT_ValueDown.UseVisualStyleBackColor = True
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = My.Resources.Resources.icon_ror
        Me.PictureBox4.Location = New System.Drawing.Point(8, 69)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(25, 25)
        Me.PictureBox4.TabIndex = 16
        Me.PictureBox4.TabStop = False
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label7.ForeColor = System.Drawing.Color.Gray
        Me.Label7.Location = New System.Drawing.Point(39, 69)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(69, 25)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "RoR"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LB_RoRAct
        '
        Me.LB_RoRAct.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LB_RoRAct.ForeColor = System.Drawing.Color.Gray
        Me.LB_RoRAct.Location = New System.Drawing.Point(114, 69)
        Me.LB_RoRAct.Name = "LB_RoRAct"
        Me.LB_RoRAct.Size = New System.Drawing.Size(56, 25)
        Me.LB_RoRAct.TabIndex = 8
        Me.LB_RoRAct.Text = "00:00"
        Me.LB_RoRAct.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PictureBox5
        '
        Me.PictureBox5.Image = My.Resources.Resources.Stopwatch_25x26
        Me.PictureBox5.Location = New System.Drawing.Point(43, 131)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(27, 27)
        Me.PictureBox5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox5.TabIndex = 16
        Me.PictureBox5.TabStop = False
        '
        'PictureBox6
        '
        Me.PictureBox6.Image = My.Resources.Resources.Zoom_In_Opage
        Me.PictureBox6.Location = New System.Drawing.Point(8, 131)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(27, 27)
        Me.PictureBox6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox6.TabIndex = 16
        Me.PictureBox6.TabStop = False
        '
        'LB_Temp_Offset
        '
        Me.LB_Temp_Offset.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LB_Temp_Offset.ForeColor = System.Drawing.Color.Purple
        Me.LB_Temp_Offset.Location = New System.Drawing.Point(176, 95)
        Me.LB_Temp_Offset.Name = "LB_Temp_Offset"
        Me.LB_Temp_Offset.Size = New System.Drawing.Size(56, 17)
        Me.LB_Temp_Offset.TabIndex = 17
        Me.LB_Temp_Offset.Text = "+?? C"
        Me.LB_Temp_Offset.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LB_Power_Offset
        '
        Me.LB_Power_Offset.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LB_Power_Offset.ForeColor = System.Drawing.Color.Purple
        Me.LB_Power_Offset.Location = New System.Drawing.Point(236, 95)
        Me.LB_Power_Offset.Name = "LB_Power_Offset"
        Me.LB_Power_Offset.Size = New System.Drawing.Size(69, 17)
        Me.LB_Power_Offset.TabIndex = 18
        Me.LB_Power_Offset.Text = "Rec:???%"
        Me.LB_Power_Offset.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LB_Drumspeed_Offset
        '
        Me.LB_Drumspeed_Offset.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LB_Drumspeed_Offset.ForeColor = System.Drawing.Color.Purple
        Me.LB_Drumspeed_Offset.Location = New System.Drawing.Point(300, 95)
        Me.LB_Drumspeed_Offset.Name = "LB_Drumspeed_Offset"
        Me.LB_Drumspeed_Offset.Size = New System.Drawing.Size(56, 17)
        Me.LB_Drumspeed_Offset.TabIndex = 18
        Me.LB_Drumspeed_Offset.Text = "+?? Hz"
        Me.LB_Drumspeed_Offset.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LB_DrumPressure_Offset
        '
        Me.LB_DrumPressure_Offset.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LB_DrumPressure_Offset.ForeColor = System.Drawing.Color.Purple
        Me.LB_DrumPressure_Offset.Location = New System.Drawing.Point(362, 95)
        Me.LB_DrumPressure_Offset.Name = "LB_DrumPressure_Offset"
        Me.LB_DrumPressure_Offset.Size = New System.Drawing.Size(56, 17)
        Me.LB_DrumPressure_Offset.TabIndex = 18
        Me.LB_DrumPressure_Offset.Text = "+?? Pa"
        Me.LB_DrumPressure_Offset.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PictureBox7
        '
        Me.PictureBox7.Image = My.Resources.Resources.icon_events
        Me.PictureBox7.Location = New System.Drawing.Point(76, 131)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(27, 27)
        Me.PictureBox7.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox7.TabIndex = 16
        Me.PictureBox7.TabStop = False
        '
        'usrRoasterSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LB_DrumPressure_Offset)
        Me.Controls.Add(Me.LB_Drumspeed_Offset)
        Me.Controls.Add(Me.LB_Power_Offset)
        Me.Controls.Add(Me.LB_Temp_Offset)
        Me.Controls.Add(Me.PictureBox6)
        Me.Controls.Add(Me.PictureBox7)
        Me.Controls.Add(Me.PictureBox5)
        Me.Controls.Add(Me.PictureBox4)
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.LB_ActPower2)
        Me.Controls.Add(Me.LB_DrumPressure2)
        Me.Controls.Add(Me.LB_ActPower1)
        Me.Controls.Add(Me.LB_DrumPressure1)
        Me.Controls.Add(Me.BAR_ActPower)
        Me.Controls.Add(Me.BAR_DrumPressure)
        Me.Controls.Add(Me.TB_Status)
        Me.Controls.Add(Me.TB_Edit)
        Me.Controls.Add(Me.BT_DischargeValve)
        Me.Controls.Add(Me.BT_IntakeValve)
        Me.Controls.Add(Me.BT_Drum_Setp)
        Me.Controls.Add(Me.BT_ExhaustFan_Setp)
        Me.Controls.Add(Me.BT_Power_Setp)
        Me.Controls.Add(Me.BT_Temp_Setp)
        Me.Controls.Add(Me.LB_DischargeValve)
        Me.Controls.Add(Me.LB_IntakeValve)
        Me.Controls.Add(Me.LB_ExhaustFan_Setp)
        Me.Controls.Add(Me.LB_Drum_Setp)
        Me.Controls.Add(Me.LB_Power_Setp)
        Me.Controls.Add(Me.LB_AirAct)
        Me.Controls.Add(Me.LB_BeanAct)
        Me.Controls.Add(Me.LB_RoRAct)
        Me.Controls.Add(Me.LB_RemainAct)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LB_Temp_Setp)
        Me.Controls.Add(Me.BT_ValueUp)
        Me.Controls.Add(Me.BT_ValueDown)
        Me.Name = "usrRoasterSettings"
        Me.Size = New System.Drawing.Size(486, 166)
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BT_ValueUp As System.Windows.Forms.Button
    Friend WithEvents BT_ValueDown As System.Windows.Forms.Button
    Friend WithEvents LB_Temp_Setp As System.Windows.Forms.Label
    Friend WithEvents BT_Temp_Setp As System.Windows.Forms.Button
    Friend WithEvents BT_Power_Setp As System.Windows.Forms.Button
    Friend WithEvents BT_ExhaustFan_Setp As System.Windows.Forms.Button
    Friend WithEvents BT_Drum_Setp As System.Windows.Forms.Button
    Friend WithEvents BT_IntakeValve As System.Windows.Forms.Button
    Friend WithEvents BT_DischargeValve As System.Windows.Forms.Button
    Friend WithEvents LB_Power_Setp As System.Windows.Forms.Label
    Friend WithEvents LB_Drum_Setp As System.Windows.Forms.Label
    Friend WithEvents LB_ExhaustFan_Setp As System.Windows.Forms.Label
    Friend WithEvents LB_IntakeValve As System.Windows.Forms.Label
    Friend WithEvents LB_DischargeValve As System.Windows.Forms.Label
    Friend WithEvents TB_Edit As System.Windows.Forms.TextBox
    Friend WithEvents SettingsRefresh As System.Windows.Forms.Timer
    Friend WithEvents SendDelayTimer As System.Windows.Forms.Timer
    Friend WithEvents ResponseTimer As System.Windows.Forms.Timer
    Friend WithEvents BAR_DrumPressure As System.Windows.Forms.ProgressBar
    Friend WithEvents LB_DrumPressure1 As System.Windows.Forms.Label
    Friend WithEvents LB_DrumPressure2 As System.Windows.Forms.Label
    Friend WithEvents ErrorRefresh As System.Windows.Forms.Timer
    Friend WithEvents ErrorScroll_Next As System.Windows.Forms.Timer
    Friend WithEvents TB_Status As System.Windows.Forms.TextBox
    Friend WithEvents LB_ActPower1 As System.Windows.Forms.Label
    Friend WithEvents BAR_ActPower As System.Windows.Forms.ProgressBar
    Friend WithEvents LB_ActPower2 As System.Windows.Forms.Label
    Friend WithEvents ClickAndHold As System.Windows.Forms.Timer
    Friend WithEvents ClickRepeatInterval As System.Windows.Forms.Timer
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LB_RemainAct As System.Windows.Forms.Label
    Friend WithEvents LB_BeanAct As System.Windows.Forms.Label
    Friend WithEvents LB_AirAct As System.Windows.Forms.Label
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LB_RoRAct As System.Windows.Forms.Label
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents LB_Temp_Offset As System.Windows.Forms.Label
    Friend WithEvents LB_Power_Offset As System.Windows.Forms.Label
    Friend WithEvents LB_Drumspeed_Offset As System.Windows.Forms.Label
    Friend WithEvents LB_DrumPressure_Offset As System.Windows.Forms.Label
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox

End Class
