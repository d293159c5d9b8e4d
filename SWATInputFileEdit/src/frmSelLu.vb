' Lets the user pick a replacement land use and adds it as a new row in the land-use update grid
' on the LUP edit form. Load fills the list with each distinct LANDUSE value from the hru table.
' Choosing an item enables OK. OK builds a row from the land use selected on the edit form and the
' first four characters of the chosen item, then records which land use is being changed.
Imports System.Data
Imports OleDb
Imports System.Math
Imports SWAT_InputFileGen.Module1


Namespace SWAT_InputFileEdit
Public Class frmSelLu

    Private Sub frmSelLu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' GROUP BY returns each land use only once, sorted by ORDER BY.
        Dim cmd As OleDbCommand = New OleDbCommand("SELECT LANDUSE FROM hru GROUP BY LANDUSE ORDER BY LANDUSE;", cnSwatInput)
        cmd.CommandTimeout = 30

        Dim adp As New OleDbDataAdapter
        adp.SelectCommand = cmd
        Dim ds As New DataSet
        adp.Fill(ds, "tblCrops")
        Dim tbCrops As DataTable
        tbCrops = ds.Tables("tblCrops")

        For i As Integer = 0 To tbCrops.Rows.Count - 1
            lstCrops.Items.Add(tbCrops.Rows(i).Item("LANDUSE"))
        Next

    End Sub

    Private Sub cmdOkOp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOkOp.Click
        Dim strLuToChange As String
        strLuToChange = frmLupEditForm.lstLandUse.SelectedItem
        Dim drowLupEdit As DataRow
        drowLupEdit = frmLupEditForm.tbLupEdit.NewRow

        drowLupEdit.Item(0) = strLuToChange
        ' Keeps at most four leading characters and then trims them, so an item "XYZW1" gives
        ' "XYZW".
        drowLupEdit.Item(1) = Trim(Strings.Left(lstCrops.SelectedItem, 4))
        ' The third column is always set to 100 for a new row.
        drowLupEdit.Item(2) = 100
        frmLupEditForm.tbLupEdit.Rows.Add(drowLupEdit)
        frmLupEditForm.dgLuUp.Refresh()
        frmLupEditForm.strLuToChange = strLuToChange
        frmSelLuForm.Close()
    End Sub

    Private Sub cmdCancelOp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelOp.Click
        frmSelLuForm.Close()
    End Sub


    Private Sub lstCrops_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCrops.SelectedValueChanged
        ' OK is never disabled again here once an item has been chosen.
        If lstCrops.SelectedItems.Count > 0 Then
            cmdOkOp.Enabled = True

        End If

    End Sub

End Class
End Namespace
