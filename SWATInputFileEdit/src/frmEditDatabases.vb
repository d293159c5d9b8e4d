' Lets the user pick one database table by its label in a list and opens the matching editor form
' as a modal dialog. OK or a double-click on a list item starts the editor, and Cancel closes the
' picker.
Namespace SWAT_InputFileEdit
Public Class frmEditDatabases

    Private Sub frmEditDatabases_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click

        ' The selected item is matched against fixed label texts, so these labels must equal the
        ' list entries exactly; no selection, or a label with no match, falls through to the
        ' warning.
        If lstTables.SelectedItem = "Pesticides" Then

            ' Each branch builds a new editor instance, so every opening starts from a fresh form
            ' object. ShowDialog blocks here until that editor closes, and the picker stays open
            ' afterwards.
            frmPestEditForm = New frmPestEdit
            frmPestEditForm.ShowDialog()

        ElseIf lstTables.SelectedItem = "Tillage" Then

            frmTillEditForm = New frmTillEdit
            frmTillEditForm.ShowDialog()

        ElseIf lstTables.SelectedItem = "Fertilizers" Then

            frmFertEditForm = New frmFertEdit
            frmFertEditForm.ShowDialog()

        ElseIf lstTables.SelectedItem = "Urban" Then

            frmUrbanEditForm = New frmUrbanEdit
            frmUrbanEditForm.ShowDialog()

        ElseIf lstTables.SelectedItem = "Land Cover/Plant Growth" Then

            frmCropEditForm = New frmCropEdit
            frmCropEditForm.ShowDialog()

        ElseIf lstTables.SelectedItem = "User Soils" Then

            frmUsrSoilEditForm = New frmUsrSoilEdit
            frmUsrSoilEditForm.ShowDialog()

        ElseIf lstTables.SelectedItem = "User Weather Stations" Then
            frmUserWgnEditForm = New frmUserWgnEdit
            frmUserWgnEditForm.ShowDialog()
        ElseIf lstTables.SelectedItem = "Septic WQ" Then
            frmSeptWqEditForm = New frmSeptWqEdit
            frmSeptWqEditForm.ShowDialog()
        ElseIf lstTables.SelectedItem = "Low Impact Development (LID)" Then
            frmLIDEditForm = New frmLIDEdit
            frmLIDEditForm.ShowDialog()
        Else
            MsgBox("Select a Database", MsgBoxStyle.Exclamation, "ArcSWAT")
        End If

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        ' Closes only this picker without opening any editor.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Opens the chosen database's editor as OK does, without its message for an empty selection.
    ''' </summary>
    Private Sub lstTables_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTables.DoubleClick

        If lstTables.SelectedItem IsNot Nothing Then cmdOk_Click(sender, e)

    End Sub
End Class
End Namespace
