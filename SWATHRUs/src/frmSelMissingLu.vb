' Lets the user pick the crop code for a land use value that has no match. Load opens its own Jet
' connection to m_wsnOutGDB in the shared cnSwatInput, lists every crop and closes the connection
' again. OK keeps the chosen code in LULSvariables.sMissingLandUse and writes it into column 2 of
' the selected row of FlexGridLU on frmLuSoils.
Option Strict Off
Option Explicit On
Public Class frmSelMissingLu
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	Private Sub frmSelMissingLu_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim cmdCrops As OleDb.OleDbCommand
        Dim dadCrops As OleDb.OleDbDataAdapter
        Dim dsCrops As DataSet
        Dim tbCrops As DataTable
        Dim i As Integer
        ' This replaces the shared cnSwatInput, and the Finally below closes it, so after Load
        ' that shared connection is left closed.
        LULSvariables.cnSwatInput = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & LULSvariables.m_wsnOutGDB)
        LULSvariables.cnSwatInput.Open()
        Try
        ' Unlike frmSelLu, there is no filter here, so every crop is listed.
        cmdCrops = New OleDb.OleDbCommand("SELECT crop.CPNM, crop.CROPNAME FROM crop;", LULSvariables.cnSwatInput)
        cmdCrops.CommandTimeout = 30

        dadCrops = New OleDb.OleDbDataAdapter
        dadCrops.SelectCommand = cmdCrops
        dsCrops = New DataSet
        dadCrops.Fill(dsCrops, "tblCrops")
        tbCrops = dsCrops.Tables("tblCrops")
        For i = 0 To tbCrops.Rows.Count - 1
            lstCrops.Items.Add(tbCrops.Rows(i).Item("CPNM") & " (" & tbCrops.Rows(i).Item("CROPNAME") & " )")
        Next i
        Finally
            LULSvariables.cnSwatInput.Close()
        End Try
    End Sub
    Private Sub lstCrops_SelectedValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstCrops.SelectedValueChanged
        If lstCrops.SelectedItems.Count > 0 Then
            cmdOkOp.Enabled = True
        End If
    End Sub
	Private Sub cmdCancelOp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancelOp.Click
		LULSvariables.frmSelMissingLuForm.Close()
	End Sub
	Private Sub cmdOkOp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOkOp.Click
        Dim row As Integer

        ' The code is the first four characters of the item, trimmed, so "ABC (Some crop )" yields
        ' "ABC".
        LULSvariables.sMissingLandUse = Trim(Microsoft.VisualBasic.Left(lstCrops.SelectedItem, 4))

        'update usersoil file
        row = LULSvariables.frmLuSoils.FlexGridLU.RowSel
        LULSvariables.frmLuSoils.FlexGridLU.set_TextMatrix(row, 2, LULSvariables.sMissingLandUse)

        LULSvariables.frmSelMissingLuForm.Close()
    End Sub
End Class
