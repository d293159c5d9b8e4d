' Lets the user link SWAT subbasins to APEX project folders and then splices matching APEX
' commands into the SWAT watershed configuration file fig.fig. Load opens the Jet database,
' ensures the Apex_Subs link table exists, and fills two views: the list of subbasins not yet
' linked and a grid of existing links. Adding and deleting links re-run the same queries so both
' views stay in step with the table. The update routine rewrites fig.fig from a pristine backup
' once per linked subbasin.
Imports OleDb
Imports System.IO
Imports SWAT_InputFileGen
Namespace SWAT_InputFileEdit
Public Class frmIntegrateAPEX

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both adapters are kept so the add and delete handlers can re-run the load queries without
    ''' rebuilding the commands.
    ''' </summary>
    Public adpApexSubs As OleDbDataAdapter
    Public adpSwatInput As OleDbDataAdapter
    Dim cmdSwatInput As OleDbCommand
    Public dsApexSubs As DataSet

    Dim tbSub As DataTable
    Public tbApexSubs As DataTable
    Private m_strHelpItem As String = ""
    Private m_HelpItem As New MenuItem
    Private m_HelpItemLoc As String = ""

    Private Sub frmIntegrateAPEX_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' Clears noclose before closing, which is the flag ContextMenu1_Click checks when deciding
        ' whether to reuse the help window.
        If Not helpwin Is Nothing Then
            helpwin.noclose = False
            helpwin.Close()
        End If


    End Sub

    Private Sub frmIntegrateAPEX_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim strSQL As String
        m_strHelpItem = "Get Help: Integrate APEX"
        m_HelpItem.Text = m_strHelpItem
        m_HelpItemLoc = "SECTION_13_04"
        ContextMenu1.Items.Add(m_HelpItem.Text)
        AddHandler ContextMenu1.Click, AddressOf Me.ContextMenu1_Click
        cnSwatInput = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & m_wsnOutGDB)
        cnSwatInput.Open()
        cmdSwatInput = New OleDbCommand("", cnSwatInput)
        cmdSwatInput.CommandTimeout = 30
        ' Apex_Subs stores one row per linked subbasin together with the APEX TxtInOut folder that
        ' supplies its SITE file.
        If Not AccessTableExists2(cnSwatInput, "Apex_Subs") Then
            strSQL = "CREATE TABLE Apex_Subs (Subbasin Long, ApexTxtInOut Text(255))"
            cmdSwatInput.Connection = cnSwatInput
            cmdSwatInput.CommandText = strSQL
            cmdSwatInput.ExecuteNonQuery()
        End If
        ' The left join with IS Null keeps only subbasins that have no Apex_Subs row, so a
        ' subbasin leaves the list once it is linked.
        cmdSwatInput = New OleDbCommand("SELECT Sub.SUBBASIN FROM sub LEFT JOIN APEX_SUBS ON sub.SUBBASIN = APEX_SUBS.Subbasin WHERE APEX_SUBS.Subbasin IS Null;", cnSwatInput)
        cmdSwatInput.CommandTimeout = 30
        adpSwatInput = New OleDbDataAdapter
        adpSwatInput.SelectCommand = cmdSwatInput
        tbSub = New DataTable
        adpSwatInput.Fill(tbSub)
        For i = 0 To tbSub.Rows.Count - 1
            lstSubs.Items.Add(tbSub.Rows(i)("SUBBASIN"))
        Next
        cmdSwatInput = New OleDbCommand("SELECT * FROM Apex_Subs;", cnSwatInput)
        cmdSwatInput.CommandTimeout = 30
        adpApexSubs = New OleDbDataAdapter
        adpApexSubs.SelectCommand = cmdSwatInput
        dsApexSubs = New DataSet
        adpApexSubs.Fill(dsApexSubs, "tblApexSubs")
        tbApexSubs = dsApexSubs.Tables("tblApexSubs")
        dgApexSubs.SetDataBinding(dsApexSubs, "tblApexSubs")
        dgApexSubs.Refresh()
        ' Update and delete only make sense once at least one link exists.
        If tbApexSubs.Rows.Count >= 1 Then
            cmdUpdateFig.Enabled = True
            cmdDelSub.Enabled = True
        Else
            cmdUpdateFig.Enabled = False
            cmdDelSub.Enabled = False
        End If

    End Sub

    Private Sub cmdAddSub_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddSub.Click

        frmSelApexForm = New frmSelApex
        frmSelApexForm.init(lstSubs)


        frmSelApexForm.ShowDialog()
        ' The selection dialog may have inserted rows into Apex_Subs, so the list of unlinked
        ' subbasins is queried again. Add stays disabled until the user makes a new selection.
        tbSub.Clear()
        adpSwatInput.Fill(tbSub)
        lstSubs.Items.Clear()

        Dim i As Integer
        For i = 0 To tbSub.Rows.Count - 1
            lstSubs.Items.Add(tbSub.Rows(i)("SUBBASIN"))
        Next
        cmdAddSub.Enabled = False
    End Sub

    Private Sub cmdDelSub_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelSub.Click

        Dim strSQL As String
        Dim q As OleDbCommand
        q = New OleDbCommand(strSQL, cnSwatInput)
        Dim n As Integer
        ' The row that matches the grid's current row supplies the key. Column 0 of the grid is
        ' the Subbasin field.
        For n = 0 To (tbApexSubs.Rows.Count - 1)
            If dgApexSubs.CurrentRowIndex = n Then
                strSQL = "DELETE FROM APEX_SUBS WHERE Subbasin = ?;"
                q.Parameters.AddWithValue("@Subbasin", dgApexSubs.Item(n, 0))
            End If
        Next
        q.CommandText = strSQL
        q.ExecuteNonQuery()
        frmIntegrateAPEXForm.dsApexSubs.Tables("tblApexSubs").Clear()
        frmIntegrateAPEXForm.adpApexSubs.Fill(frmIntegrateAPEXForm.dsApexSubs, "tblApexSubs")
        frmIntegrateAPEXForm.tbApexSubs = frmIntegrateAPEXForm.dsApexSubs.Tables("tblAPexSubs")
        frmIntegrateAPEXForm.dgApexSubs.Refresh()
        If tbApexSubs.Rows.Count >= 1 Then
            cmdUpdateFig.Enabled = True
            cmdDelSub.Enabled = True
        Else
            cmdUpdateFig.Enabled = False
            cmdDelSub.Enabled = False
        End If
        ' The deleted subbasin is unlinked again, so reloading tbSub puts it back in the list.
        tbSub.Clear()
        adpSwatInput.Fill(tbSub)
        lstSubs.Items.Clear()
        Dim i As Integer
        For i = 0 To tbSub.Rows.Count - 1
            lstSubs.Items.Add(tbSub.Rows(i)("SUBBASIN"))
        Next
        cmdAddSub.Enabled = False
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub


    Private Sub cmdUpdateFig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdateFig.Click

        Dim figtxt As String = m_wsnTextInOut & "\fig.fig"
        Dim figNew As String = m_wsnTextInOut & "\figNew.fig"
        Dim figSWAT As String = m_wsnTextInOut & "\figSWAT.fig"
        Dim fFigSWAT As New FileInfo(figSWAT)
        ' figSWAT.fig holds the untouched SWAT version. If it exists, fig.fig is restored from it
        ' before editing, so repeated updates never stack APEX lines on earlier ones. The backup
        ' is then rewritten from fig.fig.
        If fFigSWAT.Exists Then
            Kill(figtxt)
            FileCopy(figSWAT, figtxt)
            Kill(figSWAT)
        End If
        FileCopy(figtxt, figSWAT)

        Dim i As Integer
        Dim j As Integer
        For i = 0 To tbApexSubs.Rows.Count - 1
            j = tbApexSubs.Rows(i)("Subbasin")
            Dim oldapex As String = "SITE" & j & ".SWT"
            ' Copies the APEX output file for this subbasin into the SWAT TxtInOut folder, where
            ' the new fig line refers to it by name.
            FileCopy(tbApexSubs.Rows(i)("ApexTxtInOut") & "\" & oldapex, m_wsnTextInOut & "\" & oldapex)
            FileOpen(1, figtxt, OpenMode.Input)
            FileOpen(2, figNew, OpenMode.Output)
            Dim x As Integer = 0
            Dim y As Integer = 0
            Dim strinput As String
            Dim strout As String
            ' The first pass finds x, the largest value in columns 17–22 across the file. It also
            ' finds y, the largest value in columns 23–28 on lines whose columns 15–16 read 13,
            ' the code this routine writes on apex lines. Because each loop pass reads the fig.fig
            ' written by the previous pass, both maxima grow with every linked subbasin.
            Do While EOF(1) <> True
                strinput = LineInput(1)
                Dim thissub As Integer = Int(Val(Mid(strinput, 17, 6)))
                If (thissub > x) Then
                    x = thissub
                End If
                If Int(Val(Mid(strinput, 15, 2))) = 13 Then
                    If Int(Val(Mid(strinput, 23, 6))) > y Then
                        y = Int(Val(Mid(strinput, 23, 6)))
                    End If
                End If
            Loop
            FileClose(1)
            FileOpen(1, figtxt, OpenMode.Input)
            Dim fromsub As Integer
            'Loop the fig file once to get the fromsub and print to new file
            Do While EOF(1) <> True
                strinput = LineInput(1)
                If Microsoft.VisualBasic.Left(strinput, 8) = "subbasin" Then
                    If Int(Val(Mid(strinput, 23, 6))) = j Then
                        fromsub = Int(Val(Mid(strinput, 17, 6)))
                    End If
                    PrintLine(2, strinput)
                ElseIf Microsoft.VisualBasic.Left(strinput, 3) = "add" Then
                    ' Any add input that read fromsub is pointed at x+1, the new apex output. For
                    ' example, with x = 57 an add line with fromsub in columns 23–28 gets 58 there
                    ' and keeps its second input from columns 29–34.
                    If Int(Val(Mid(strinput, 23, 6))) = fromsub Then
                        strout = Microsoft.VisualBasic.Left(strinput, 22) + StringRight(Str(x + 1), 6) + Mid(strinput, 29, 6)
                    ElseIf Int(Val(Mid(strinput, 29, 6))) = fromsub Then
                        strout = Microsoft.VisualBasic.Left(strinput, 28) + StringRight(Str(x + 1), 6)
                    Else
                        strout = strinput
                    End If
                    PrintLine(2, strout)
                ElseIf Microsoft.VisualBasic.Left(strinput, 5) = "route" Then
                    ' A route line whose columns 29–34 held fromsub now takes x+1 as its input.
                    If Int(Val(Mid(strinput, 29, 6))) = fromsub Then
                        strout = Microsoft.VisualBasic.Left(strinput, 28) + StringRight(Str(x + 1), 6)
                    Else
                        strout = strinput
                    End If
                    PrintLine(2, strout)
                ElseIf Microsoft.VisualBasic.Left(strinput, 6) = "finish" Then
                    ' The apex command and its file-name line go just before finish. The command's
                    ' storage number is x+1 and its apex number is y+1. With x = 57 and no earlier
                    ' apex lines, the line ends with 58 and 1.
                    strout = "apex          13" + StringRight(Str(x + 1), 6) + StringRight(Str(y + 1), 6)
                    PrintLine(2, strout)
                    strout = StringRight(oldapex, 23)
                    PrintLine(2, strout)
                    PrintLine(2, strinput)
                Else
                    PrintLine(2, strinput)
                End If
            Loop
            FileClose(1)
            FileClose(2)
            ' The rewritten file replaces fig.fig so the next linked subbasin builds on it.
            Kill(figtxt)
            FileCopy(figNew, figtxt)
            Kill(figNew)
        Next
        MsgBox("Fig file update successfull.", MsgBoxStyle.Information, "ArcSWAT")
        Me.Close()
    End Sub

    Private Sub cmdSwatFig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSwatFig.Click


        Dim figtxt As String = m_wsnTextInOut & "\fig.fig"
        Dim figSWAT As String = m_wsnTextInOut & "\figSWAT.fig"
        Dim fFigSWAT As New FileInfo(figSWAT)
        ' Restores the SWAT-only fig.fig from the backup. The backup is kept, so a later update
        ' still starts from it.
        If fFigSWAT.Exists Then
            Kill(figtxt)
            FileCopy(figSWAT, figtxt)
        End If

    End Sub

    Private Sub lstSubs_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSubs.SelectedIndexChanged
        ' Add is enabled only while at least one subbasin is selected.
        If lstSubs.SelectedItems.Count >= 1 Then
            cmdAddSub.Enabled = True
        Else
            cmdAddSub.Enabled = False
        End If
    End Sub

    Private Sub frmIntegrateAPEX_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter

        'Add context menu item for help
        ContextMenu1.Items.Clear()
        m_strHelpItem = "Get Help: Integrate APEX"
        m_HelpItem.Text = m_strHelpItem
        m_HelpItemLoc = "SECTION_13_05"
        ContextMenu1.Items.Add(m_HelpItem.Text)

    End Sub

    Private Sub ContextMenu1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Click

        ' An existing help window is reused only while its noclose flag is True. Otherwise a new
        ' one is created, and it opens at page 1.
        If helpwin Is Nothing Then
            helpwin = New frmHelpMain
        Else
            If helpwin.noclose = False Then
                helpwin = New frmHelpMain
            End If
        End If

        helpwin.BringToFront()
        helpwin.Show()
        helpwin.ASPDF_WD.setCurrentPage(1)


    End Sub
End Class
End Namespace
