Imports System
Imports System.Data
Imports System.Windows.Forms
Imports OleDb
Imports SWAT_InputFileGen.mSwatFunctions

Namespace SWAT_RunSwat
Public Class frmSetDefault

    Public dsSwatInput As DataSet
    Public tbCio As DataTable
    Public adpCio As OleDbDataAdapter
    Public cmdCio As OleDbCommand
    Public cmdUpdateCio As OleDbCommand

    Dim m_strHelpItem As String = ""
    Dim m_HelpItem As New MenuItem
    Dim m_HelpItemLoc As String = ""


    Private Sub m_HelpItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        If helpwin Is Nothing Then
            helpwin = New frmHelpMain
        ElseIf helpwin.noclose = False Then
            helpwin = New frmHelpMain
        End If
        helpwin.BringToFront()
        helpwin.Show()

        helpwin.ASPDF_WD.setCurrentPage(1)
    End Sub

    Private Sub frmSetDefault_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If helpwin IsNot Nothing Then
            ' Clearing noclose lets the help window close, and the next help click then creates a
            ' new one.
            helpwin.noclose = False
            helpwin.Close()
        End If
    End Sub

    Private Sub frmSetDefault_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_HelpItem.Text = "Help"
        ContextMenu1.MenuItems.Add(m_HelpItem)
        ' The handler is attached once here; MouseEnter only re-adds the item, so one click opens
        ' help once.
        AddHandler m_HelpItem.Click, AddressOf Me.m_HelpItem_Click

        ' search for sub-folders in the 'Scenarios folder' to populate the listbox with
        Dim folders As Scripting.Folders
        Dim folder As Scripting.Folder
        Dim fs As Scripting.FileSystemObject
        fs = New Scripting.FileSystemObject
        folder = fs.GetFolder(m_wsnProject & "\Scenarios\")
        folders = folder.SubFolders

        ' loop through each subfolder - they should be different scenarios. Populate the listbox with the different names
        For Each fold As Scripting.Folder In folders
            ' Default is the copy target, so it is left out of the list and can never be copied
            ' onto itself.
            If fold.Name = "Default" Then Continue For
            lstSims.Items.Add(fold.Name)
        Next
    End Sub

    Private Sub frmSetDefault_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        ' Clearing first keeps the help item from appearing twice, since Load already added it.
        ContextMenu1.MenuItems.Clear()
        m_strHelpItem = "Get Help: Set Default Sim"
        m_HelpItem.Text = m_strHelpItem
        m_HelpItemLoc = "SECTION_14_03"
        ContextMenu1.MenuItems.Add(m_HelpItem)
    End Sub

    Private Sub cmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopy.Click
        ' delete the current 'default' folder and create a new 'default' folder with the selected scenario

        ' create a file system object
        Dim fs As New Scripting.FileSystemObject

        ' ask the user if he is sure
        Dim Ans As MsgBoxResult
        Ans = MsgBox("Are you sure you want to delete the current 'Default' folder and replace it with the selecetd simulation?", MsgBoxStyle.YesNo)
        ' Nothing is deleted until the user answers Yes. The old Default TxtInOut is removed
        ' before copying because CopyDirectory merges into an existing folder, and files found
        ' only in the old default would otherwise remain.
        If Ans = MsgBoxResult.No Then
            Exit Sub
        End If

        ' first delete the default TxtInOut folder
        DeleteFolder(m_wsnProject & "\Scenarios\Default\TxtInOut")

        ' copy selected simulation files to default
        Cursor.Current = Cursors.WaitCursor

        ' copy the TxtInOut folder
        My.Computer.FileSystem.CopyDirectory(m_wsnProject & "\Scenarios\" & lstSims.SelectedItem & "\TxtInOut", m_wsnProject & "\Scenarios\Default\TxtInOut", True)

        ' copy the Output.mdb to databases folder
        My.Computer.FileSystem.CopyFile(m_wsnProject & "\Scenarios\" & lstSims.SelectedItem & "\TablesIn\" & FileName(m_wsnOutGDB, False), m_wsnOutGDB, True)

        Cursor.Current = Cursors.Default

        MsgBox("Simulation '" & lstSims.SelectedItem & "' copied to default simulation.", MsgBoxStyle.Information, "ArcSWAT")

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub lstSims_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSims.SelectedValueChanged

        ' Copy is enabled only while an item is selected, so cmdCopy_Click always has a scenario
        ' name to build paths from.
        If lstSims.SelectedItems.Count >= 1 Then
            cmdCopy.Enabled = True
        Else
            cmdCopy.Enabled = False
        End If

    End Sub

End Class
End Namespace
