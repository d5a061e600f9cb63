Imports LogServices
Public Class frmRecipeActions
    Public EditObject As clsRecipe_by_RoR ' set from the frmRecipe file when the dialog is (about to be) shown.
    Private PrevActionExecutedCount As Integer

    Private Sub frmRecipeActions_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' The timer runs only while the recipe is playing and the dialog is visible, so hiding the
        ' dialog stops it. EditObject must be set before the dialog is shown.
        Timer1.Enabled = EditObject.CurrentState = clsRecipe_by_RoR.STATES.PLAY And Me.Visible
        If Me.Visible = True Then
            ' Starting below any real count forces the next tick to refresh once more and record
            ' the actual executed count.
            PrevActionExecutedCount = -1
            RefreshListView()
        End If
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' this vf is used to check if an action is executed, or rather waiting to be executed (duration not yet elapsed, maybe needs to merge with frmcontrol.
        Dim i As Integer
        For Each Ra As clsRecipe_by_RoR.clsRecipeAction In EditObject.RecipeActions
            If Ra.Executed Then i += 1
        Next
        ' Rebuild only when the executed count changes, because a rebuild clears the list and with
        ' it the user's selection.
        If i <> PrevActionExecutedCount Then
            RefreshListView()
            PrevActionExecutedCount = i
        End If
    End Sub

    Private Sub PB_New_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_New.Click
        ' new screen must open, if the screen is confirmed with ok, the item selected is added to the action list.
        Dim LForm As frmRecipeActionsEdit
        Dim Ra As New clsRecipe_by_RoR.clsRecipeAction
        LForm = frmRecipeActionsEdit
        LForm.EditObject = Ra
        If LForm.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The new action is added only on OK. On cancel it is discarded.
            EditObject.RecipeActions.Add(Ra)
            RefreshListView()
        End If

    End Sub

    Private Sub PB_Edit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_Edit.Click, ListView1.DoubleClick
        Dim LForm As frmRecipeActionsEdit
        If IsSomething(ListView1.FocusedItem) Then
            LForm = frmRecipeActionsEdit
            ' The Tag holds the action object itself, so the edit dialog works on the action in
            ' the recipe.
            LForm.EditObject = ListView1.FocusedItem.Tag
            If LForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                RefreshListView()
            End If

        End If

    End Sub

    Private Sub PB_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_Delete.Click
        ' user clicks delete, so the selected action must be removed from the collection
        If IsSomething(Me.ListView1.FocusedItem) Then
            EditObject.RecipeActions.Remove(Me.ListView1.FocusedItem.Tag)
            RefreshListView()
        End If
    End Sub

    Private Sub RefreshListView()
        ' the list will be presented according to configured order (like in fldr of clsrecipe; and until it is implemented: set in a collection)
        Dim LItem As ListViewItem
        Me.ListView1.Items.Clear()
        ' This sorts the recipe's own collection, so the new order is kept in EditObject as well
        ' as on screen.
        EditObject.RecipeActions.Sort(New clsRecipe_by_RoR.clsRecipeActionSorter)
        For Each Action As clsRecipe_by_RoR.clsRecipeAction In EditObject.RecipeActions
            LItem = Action.AsListviewItem() ' would bet better if clsRecipeAction would be inherited from listviewitem.
            If EditObject.CurrentState = clsRecipe_by_RoR.STATES.PLAY Then
                If Action.Executed Then
                    LItem.BackColor = Color.Green
                Else
                    LItem.BackColor = Color.White
                End If
            End If
            Me.ListView1.Items.Add(LItem)
        Next
    End Sub

    Private Sub PB_Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_Ok.Click
        DialogResult = DialogResult.OK
        ' The roaster panel shows this dialog modeless as its live view, which DialogResult does not close.
        If Not Modal Then Hide()
    End Sub

    Private Sub PB_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_Cancel.Click
        DialogResult = DialogResult.Cancel
        If Not Modal Then Hide()
    End Sub

End Class
