' Records the chosen subbasins, each paired with an APEX folder path, as rows in the Apex_Subs
' table, then reloads and shows that table on the APEX integration form. The caller must call init
' before OK is clicked, because OK reads the selected items of the list box that init stores. The
' folder button fills the path text box, and every inserted row uses that path.
Imports OleDb
Imports System.Windows.Forms.MessageBox
Imports System.Math
Imports SWAT_InputFileGen.Module1

Namespace SWAT_InputFileEdit
Public Class frmSelApex
    Private m_lstSub As ListBox

    ''' <summary>
    ''' Stores the caller's list box so OK can read its selected subbasins later.
    ''' </summary>
    Sub init(ByVal lstSub As Windows.Forms.ListBox)
        m_lstSub = lstSub
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click


        Dim i As Integer = 0

        For i = 0 To m_lstSub.SelectedItems.Count - 1
            ' The selected item is converted to Integer, so the list is expected to hold subbasin
            ' numbers.
            Dim iSub As Integer = m_lstSub.SelectedItems(i)

            ' OleDb binds "?" parameters by position, so they must be added in column order.
            Dim cmd As New OleDbCommand("INSERT INTO Apex_Subs (Subbasin, ApexTxtInOut) Values(?, ?);", cnSwatInput)
            cmd.Parameters.AddWithValue("?", iSub)
            cmd.Parameters.AddWithValue("?", txtApexPath.Text)
            cmd.ExecuteNonQuery()

        Next


      
        ' Clearing first stops Fill from adding the rows again on top of those already loaded.
        frmIntegrateAPEXForm.dsApexSubs.Tables("tblApexSubs").Clear()
        frmIntegrateAPEXForm.adpApexSubs.Fill(frmIntegrateAPEXForm.dsApexSubs, "tblApexSubs")
        frmIntegrateAPEXForm.tbApexSubs = frmIntegrateAPEXForm.dsApexSubs.Tables("tblApexSubs")
        frmIntegrateAPEXForm.dgApexSubs.Refresh()
        ' Delete is enabled only when at least one row exists.
        If frmIntegrateAPEXForm.tbApexSubs.Rows.Count >= 1 Then
            frmIntegrateAPEXForm.cmdUpdateFig.Enabled = True
            frmIntegrateAPEXForm.cmdDelSub.Enabled = True
        Else
            frmIntegrateAPEXForm.cmdDelSub.Enabled = False

        End If
        Me.Close()
    End Sub

    Private Sub cmdFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFile.Click

        Me.FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        If (Me.FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            Me.txtApexPath.Text = FolderBrowserDialog1.SelectedPath
        End If

    End Sub


End Class
End Namespace
