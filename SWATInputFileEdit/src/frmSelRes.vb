' Lets the user pick a reservoir by subbasin number and then opens the reservoir editor. On load
' it opens cnSwatInput on the m_wsnOutGDB database, reads every row of the res table into a data
' set and fills the combo box from the SUBBASIN column. The OK button is enabled only while the
' combo box has text. OK stores the choice in valCurrRes and shows frmResEdit modally. If the
' table is empty, a message appears on load and the form closes itself, along with the connection,
' when activated.
Imports SWAT_InputFileGen.Module1
Imports OleDb
Imports System.Drawing.Drawing2D

Namespace SWAT_InputFileEdit
Public Class frmSelRes

    'Declare variables to connect to database
    Public dsResInput As DataSet
    Public adpResInput As OleDbDataAdapter
    Public cbResInput As OleDbCommandBuilder
    Public cmdResInput As OleDbCommand

    ''' <summary>
    ''' Filled in Load, which runs before Activated, so the row check in the Activated handler can
    ''' use it.
    ''' </summary>
    Public tbRes As DataTable

    Private Sub FrmSelRes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Open connection to SwatInput database
        cnSwatInput = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & m_wsnOutGDB)
        cnSwatInput.Open()

        'Open reservoirs table and fill data set
        cmdResInput = New OleDbCommand("SELECT * FROM res;", cnSwatInput)
        cmdResInput.CommandTimeout = 30
        adpResInput = New OleDbDataAdapter
        adpResInput.SelectCommand = cmdResInput
        dsResInput = New DataSet
        adpResInput.Fill(dsResInput, "tblRes")
        tbRes = dsResInput.Tables("tblRes")


        cboSubbasin.Items.Clear()
        Dim i As Integer

        For i = 0 To tbRes.Rows.Count - 1
            cboSubbasin.Items.Add(tbRes.Rows(i).Item("SUBBASIN"))
        Next

        If tbRes.Rows.Count < 1 Then
            MsgBox("There are no reservoirs in the watershed.", MsgBoxStyle.Information, "ArcSWAT")
        End If

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        ' CInt turns the selected SUBBASIN value into the number frmResEdit reads from valCurrRes.
        valCurrRes = CInt(cboSubbasin.SelectedItem)

        frmResEditForm = New frmResEdit
        frmResEditForm.ShowDialog()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        'Close connection to SwatInput database
        cnSwatInput.Close()

        Me.Close()

    End Sub


    Private Sub cboSubbasin_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSubbasin.SelectedValueChanged

        If cboSubbasin.Text <> "" Then
            cmdOK.Enabled = True
        Else
            cmdOK.Enabled = False
        End If

    End Sub

    Private Sub frmSelRes_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        'If there are no reservoirs, return to previous form
        If tbRes.Rows.Count < 1 Then
            'Close connection to SwatInput database
            cnSwatInput.Close()

            Me.Close()
        End If

    End Sub

End Class
End Namespace
