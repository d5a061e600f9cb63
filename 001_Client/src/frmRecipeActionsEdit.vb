' Edits a single recipe action held in EditObject, which the caller must assign before showing the
' dialog because the OK handler and the preset routines read it without checking. On load, the
' trigger list is filled from the trigger-type enum, and the action list gets the four setpoint
' overrides plus open, close, start and stop commands only when the roaster model is CGM. When the
' form is shown, the object's values are copied into the controls. Selection handlers then set the
' parameter limits and the duration controls. OK writes everything back with times in seconds, and
' Cancel only closes.
Imports LogServices.Common
Imports GlobalsCommon

Public Class frmRecipeActionsEdit

    Public EditObject As clsRecipe_by_RoR.clsRecipeAction

#Region "Initialization"

    Private Sub frmRecipeActionsEdit_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Binding to the enum values makes SelectedItem and SelectedValue enum members, so they
        ' can be compared directly with tTRIGGERTYPE.Time.
        CB_Triggertype.DataSource = System.Enum.GetValues(GetType(clsRecipe_by_RoR.clsRecipeAction.tTRIGGERTYPE))

        CB_Action.Items.Clear()
        CB_Action.Items.Add(tRoasterCommands.Override_Setpoint_Air)
        CB_Action.Items.Add(tRoasterCommands.Override_Setpoint_Power)
        CB_Action.Items.Add(tRoasterCommands.Override_Setpoint_Drumspeed)
        CB_Action.Items.Add(tRoasterCommands.Override_Setpoint_ExhaustFan)
        Select Case RoasterModel_ID
            Case tRoasterModel.CGM
                CB_Action.Items.Add(tRoasterCommands.Intake_Open)
                CB_Action.Items.Add(tRoasterCommands.Intake_Close)
                CB_Action.Items.Add(tRoasterCommands.Flavouring_Start)
                CB_Action.Items.Add(tRoasterCommands.Flavouring_Stop)
                CB_Action.Items.Add(tRoasterCommands.Stirrer_Start)
                CB_Action.Items.Add(tRoasterCommands.Stirrer_Stop)
                CB_Action.Items.Add(tRoasterCommands.CoolingFan_Start)
                CB_Action.Items.Add(tRoasterCommands.CoolingFan_Stop)
                CB_Action.Items.Add(tRoasterCommands.Discharge_Open)
                CB_Action.Items.Add(tRoasterCommands.Discharge_Close)
            Case Else

        End Select


    End Sub


    Private Sub frmRecipeActionsEdit_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If IsSomething(EditObject) Then


            'Load the object into the form
            CB_Triggertype.SelectedItem = EditObject.TriggerType
            ' Setting the action raises CB_Action_SelectedIndexChanged, which applies the
            ' parameter limits before the value is assigned below. For setpoint actions it also
            ' forces Infinite; the duration test that follows then picks the radio again.
            CB_Action.SelectedItem = EditObject.ActionType

            ' A stored duration of zero or less, including the -1 written by OK, is shown as
            ' infinite.
            If EditObject.ActionDuration > 0 Then
                RB_Timed.Checked = True
            Else
                RB_Infinite.Checked = True
            End If

            Preset_TriggerValue()
            Preset_TimingMode()
            UpDn_ActionParameter.Value = EditObject.ActionParameter


            ' Power is shown one below its stored value, and OK adds the one back. For example,
            ' stored 51 shows as 50 and is saved again as 51.
            If CB_Action.SelectedItem = tRoasterCommands.Override_Setpoint_Power And UpDn_ActionParameter.Value >= 1 Then
                UpDn_ActionParameter.Value -= 1
            End If

        End If
    End Sub


    Private Sub PB_Ok_Click(sender As Object, e As EventArgs) Handles PB_Ok.Click

        EditObject.TriggerType = CB_Triggertype.SelectedItem
        EditObject.ActionType = CB_Action.SelectedItem
        ' A time trigger is stored in seconds, so 3 min 20 s becomes 200. Any other trigger stores
        ' the temperature as entered.
        If CB_Triggertype.SelectedValue = clsRecipe_by_RoR.clsRecipeAction.tTRIGGERTYPE.Time Then
            EditObject.TriggerParameter = (UpDn_TriggerValue_a.Value * 60) + UpDn_TriggerValue_b.Value
        Else
            EditObject.TriggerParameter = UpDn_TriggerValue_a.Value
        End If

        If RB_Infinite.Checked Then
            ' -1 marks an action with no end time.
            EditObject.ActionDuration = -1
        Else
            EditObject.ActionDuration = (UpDn_ActionDuration_a.Value * 60) + UpDn_ActionDuration_b.Value
        End If

        ' The increment is skipped when the value is already at MaxPwr_By_Version, so that value
        ' is stored unchanged.
        If CB_Action.SelectedItem = tRoasterCommands.Override_Setpoint_Power And UpDn_ActionParameter.Value < MaxPwr_By_Version() Then
            UpDn_ActionParameter.Value += 1
        End If

        EditObject.ActionParameter = UpDn_ActionParameter.Value

        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' EditObject is left untouched, so the caller's action keeps its earlier values.
    ''' </summary>
    Private Sub PB_Cancel_Click(sender As Object, e As EventArgs) Handles PB_Cancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

#End Region

#Region "GUI presets"

    Private Sub CB_Triggertype_SelectedValueChanged(sender As Object, e As EventArgs) Handles CB_Triggertype.SelectedValueChanged
        Preset_TriggerValue()
    End Sub

    ''' <summary>
    ''' Every action that takes a parameter is locked to infinite duration, with both radios
    ''' disabled.
    ''' </summary>
    Private Sub SetActionParameter_Limits(MinValue As Single, MaxValue As Single, Eng_Units As String)
        RB_Infinite.Checked = True
        RB_Infinite.Enabled = False
        RB_Timed.Enabled = False
        UpDn_ActionParameter.EngUnits = Eng_Units
        UpDn_ActionParameter.Minimum = MinValue
        UpDn_ActionParameter.Maximum = MaxValue
        UpDn_ActionParameter.Visible = True

    End Sub

    ''' <summary>
    ''' The caption, the radios and the parameter box are reset first, so nothing carries over from
    ''' the previous selection. Open and start commands keep both timing options and have no
    ''' parameter.
    ''' </summary>
    Private Sub CB_Action_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CB_Action.SelectedIndexChanged
        Me.Groupbox1.Text = "Duration"
        RB_Timed.Enabled = True
        RB_Infinite.Enabled = True

        UpDn_ActionParameter.Visible = False
        Select Case CB_Action.SelectedItem
            Case tRoasterCommands.Override_Setpoint_Air
                Me.Groupbox1.Text = "New temperature setpoint"
                SetActionParameter_Limits(10, T_Max_Setp, Units_C_or_F)

            Case tRoasterCommands.Override_Setpoint_Power
                Me.Groupbox1.Text = "New power setpoint"
                SetActionParameter_Limits(0, MaxPwr_By_Version, "%")


            Case tRoasterCommands.Override_Setpoint_Drumspeed
                Me.Groupbox1.Text = "New drumspeed setpoint"
                SetActionParameter_Limits(usrRoasterSettings.DRUM_MIN, usrRoasterSettings.DRUM_MAX, "Hz")


            Case tRoasterCommands.Override_Setpoint_ExhaustFan
                Me.Groupbox1.Text = "New airflow setpoint"
                SetActionParameter_Limits(0, 250, "Pa")

            ' Stop and close commands get no parameter and are always infinite.
            Case tRoasterCommands.Intake_Close, tRoasterCommands.Flavouring_Stop, tRoasterCommands.Stirrer_Stop,
                 tRoasterCommands.CoolingFan_Stop, tRoasterCommands.Discharge_Close

                RB_Infinite.Checked = True
                RB_Infinite.Enabled = False
                RB_Timed.Enabled = False

        End Select
        ' This runs after the radios may have been forced, so the visibility of the duration
        ' fields follows the final state.
        Preset_TimingMode()
    End Sub

    ''' <summary>
    ''' The value comes from EditObject, not from the controls, so changing the trigger type reloads
    ''' the stored number. For a time trigger, 200 seconds shows as 3 min and 20 s, with the minutes
    ''' capped at 30.
    ''' </summary>
    Private Sub Preset_TriggerValue()
        If CB_Triggertype.SelectedValue = clsRecipe_by_RoR.clsRecipeAction.tTRIGGERTYPE.Time Then
            UpDn_TriggerValue_b.Visible = True
            UpDn_TriggerValue_a.EngUnits = "min"
            UpDn_TriggerValue_a.Maximum = 30
            UpDn_TriggerValue_a.Value = EditObject.TriggerParameter \ 60
            UpDn_TriggerValue_b.Value = EditObject.TriggerParameter Mod 60
        Else
            UpDn_TriggerValue_b.Visible = False
            UpDn_TriggerValue_a.EngUnits = Units_C_or_F()
            UpDn_TriggerValue_a.Maximum = T_Max_Setp
            UpDn_TriggerValue_a.Value = EditObject.TriggerParameter
        End If
    End Sub

    ''' <summary>
    ''' Only RB_Timed is handled, because checking RB_Infinite also unchecks RB_Timed and raises
    ''' this event.
    ''' </summary>
    Private Sub TimingModeChanged(sender As Object, e As EventArgs) Handles RB_Timed.CheckedChanged
        Preset_TimingMode()
    End Sub

    Private Sub Preset_TimingMode()
        UpDn_ActionDuration_a.Visible = RB_Timed.Checked
        UpDn_ActionDuration_b.Visible = RB_Timed.Checked
        If RB_Timed.Checked Then
            UpDn_ActionDuration_a.Value = EditObject.ActionDuration \ 60
            ' Math.Max keeps the -1 infinite marker from giving negative seconds. For example, 95
            ' seconds shows as 1 min 35 s.
            UpDn_ActionDuration_b.Value = Math.Max(EditObject.ActionDuration, 0) Mod 60
        End If
    End Sub

#End Region

End Class
