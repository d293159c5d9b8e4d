Imports OleDb
Imports ESRI.ArcGIS.DataSourcesGDB

Namespace SWAT_RunSwat
''' <summary>
''' Read SWAT Output: imports the chosen output files of the Default TxtInOut folder into the output
''' database of Default\TablesOut, one table per file, and saves the Default simulation as a
''' scenario (Scenarios\name\TxtInOut, TablesIn with the project database, TablesOut).
''' </summary>
Public Class frmSwatOutput

    Dim m_strHelpItem As String = ""
    Dim m_HelpItem As New MenuItem
    Dim m_HelpItemLoc As String = ""

    Private Sub frmSwatOutput_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_HelpItem.Text = "Help"
        ContextMenu1.MenuItems.Add(m_HelpItem)
        AddHandler m_HelpItem.Click, AddressOf m_HelpItem_Click
    End Sub

    Private Sub cmdImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImport.Click
        ' Output is always imported into the Default scenario; cmdSave_Click copies this folder
        ' when the simulation is saved.
        Dim strTablesOut As String = m_wsnProject & "\Scenarios\Default\TablesOut"
        Dim fs As New Scripting.FileSystemObject
        If Not fs.FolderExists(strTablesOut) Then fs.CreateFolder(strTablesOut)
        If Not fs.FileExists(strTablesOut & "\SWATOutput.mdb") Then
            Dim pWorkspaceFactory As New AccessWorkspaceFactory
            ' The output database is created only when missing; an existing one is kept and only
            ' its tables are replaced.
            pWorkspaceFactory.Create(strTablesOut, "SWATOutput.mdb", Nothing, 0)
        End If

        Cursor.Current = Cursors.WaitCursor
        Dim cnSwatOutput As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strTablesOut & "\SWATOutput.mdb")
        cnSwatOutput.Open()
        ' Each checked output file replaces its own table: rch, sub or hru.
        If chkRch.Checked Then ImportOutputFile(cnSwatOutput, "rch")
        If chkSub.Checked Then ImportOutputFile(cnSwatOutput, "sub")
        If chkHru.Checked Then ImportOutputFile(cnSwatOutput, "hru")
        cnSwatOutput.Close()
        Cursor.Current = Cursors.Default

        MsgBox("SWAT output imported to " & strTablesOut & "\SWATOutput.mdb.", MsgBoxStyle.Information, "ArcSWAT")
    End Sub

    ''' <summary>
    ''' Writes output.strTable into the table strTable: the columns are named by the file's heading
    ''' line (the line above the first data row), the rows are the lines below it; a row's leading
    ''' word that has no heading (REACH, BIGSUB) is left out.
    ''' </summary>
    Private Sub ImportOutputFile(ByVal cnSwatOutput As OleDbConnection, ByVal strTable As String)
        ' Reads output.rch, output.sub or output.hru from the Default TxtInOut folder.
        Dim strLines() As String = System.IO.File.ReadAllLines(m_wsnTextInOut & "\output." & strTable)
        Dim sep() As Char = {" "c}
        ' the heading: a line of names above a line that ends in a number
        Dim i As Integer = 0
        ' Stops at the first non-blank line whose last word is not numeric and whose next line is
        ' non-blank and ends in a number. The file must contain such a pair, or the index runs
        ' past the end of the array.
        Do Until strLines(i).Trim() <> "" AndAlso Not IsNumeric(strLines(i).Split(sep, StringSplitOptions.RemoveEmptyEntries).Last()) AndAlso strLines(i + 1).Trim() <> "" AndAlso IsNumeric(strLines(i + 1).Split(sep, StringSplitOptions.RemoveEmptyEntries).Last())
            i = i + 1
        Loop
        Dim strFields() As String = strLines(i).Split(sep, StringSplitOptions.RemoveEmptyEntries)

        ' An earlier import of the same file is dropped, so re-importing never appends to old
        ' rows.
        If AccessTableExists2(cnSwatOutput, strTable) Then
            Dim cmdDrop As New OleDbCommand("DROP TABLE " & strTable & ";", cnSwatOutput)
            cmdDrop.ExecuteNonQuery()
        End If
        Dim strFirst() As String = strLines(i + 1).Split(sep, StringSplitOptions.RemoveEmptyEntries)
        ' Counts the leading words of a data row that have no heading; for example 10 headings and
        ' 11 words in the first row give iSkip 1, so value j is word j + 1.
        Dim iSkip As Integer = strFirst.Length - strFields.Length
        Dim strSQL As String = "CREATE TABLE " & strTable & " ("
        Dim strInsert As String = "INSERT INTO " & strTable & " VALUES ("
        Dim j As Integer
        For j = 0 To strFields.Length - 1
            ' Each column's type comes from the first data row only: Double when its value is
            ' numeric, otherwise Text(50). Brackets let headings with unusual characters serve as
            ' column names.
            strSQL = strSQL & If(j > 0, ", ", "") & "[" & strFields(j) & "] " & If(IsNumeric(strFirst(j + iSkip)), "Double", "Text(50)")
            strInsert = strInsert & If(j > 0, ", ?", "?")
        Next
        Dim cmdCreate As New OleDbCommand(strSQL & ");", cnSwatOutput)
        cmdCreate.ExecuteNonQuery()

        ' Continues from the heading line, so data rows start just below it.
        For i = i + 1 To strLines.Length - 1
            Dim strValues() As String = strLines(i).Split(sep, StringSplitOptions.RemoveEmptyEntries)
            ' Lines with fewer words than headings plus skipped words, such as blank lines, are
            ' passed over.
            If strValues.Length < strFields.Length + iSkip Then Continue For
            Dim cmdInsert As New OleDbCommand(strInsert & ");", cnSwatOutput)
            For j = 0 To strFields.Length - 1
                ' OleDb parameters bind by position, so the order of the values must follow the
                ' column order of the CREATE TABLE.
                cmdInsert.Parameters.AddWithValue(strFields(j), strValues(j + iSkip))
            Next
            cmdInsert.ExecuteNonQuery()
        Next
    End Sub

    Private Sub cmdOpenStd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpenStd.Click
        ' Opens the model's standard output summary from the Default TxtInOut folder in Notepad.
        Process.Start(New ProcessStartInfo("notepad.exe", """" & m_wsnTextInOut & "\output.std""") With {.UseShellExecute = False})
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Dim strSim As String = txtSimName.Text.Trim()
        ' An empty name or Default is refused, since Default is the working scenario being copied.
        If strSim = "" Or strSim = "Default" Then
            MsgBox("Enter a name for the simulation.", MsgBoxStyle.Information, "ArcSWAT")
            Exit Sub
        End If
        Dim strSimDir As String = m_wsnProject & "\Scenarios\" & strSim
        Dim fs As New Scripting.FileSystemObject
        If fs.FolderExists(strSimDir) Then
            If MsgBox("Simulation '" & strSim & "' exists. Do you want to replace it?", MsgBoxStyle.YesNo, "ArcSWAT") = MsgBoxResult.No Then Exit Sub
            ' A confirmed replacement deletes the whole existing scenario folder before it is
            ' recreated.
            DeleteFolder(strSimDir)
        End If

        Cursor.Current = Cursors.WaitCursor
        ' the Default simulation's text files, its project database and output database
        fs.CreateFolder(strSimDir)
        fs.CreateFolder(strSimDir & "\TablesIn")
        ' The whole TxtInOut folder, including subfolders, is copied, overwriting existing files.
        My.Computer.FileSystem.CopyDirectory(m_wsnProject & "\Scenarios\Default\TxtInOut", strSimDir & "\TxtInOut", True)
        ' The project database keeps its file name in TablesIn; the sensitivity and calibration
        ' forms open it from there.
        My.Computer.FileSystem.CopyFile(m_wsnOutGDB, strSimDir & "\TablesIn\" & FileName(m_wsnOutGDB, False), True)
        ' TablesOut exists only after an import; otherwise an empty folder is made, so every saved
        ' scenario has all three folders.
        If fs.FolderExists(m_wsnProject & "\Scenarios\Default\TablesOut") Then
            My.Computer.FileSystem.CopyDirectory(m_wsnProject & "\Scenarios\Default\TablesOut", strSimDir & "\TablesOut", True)
        Else
            fs.CreateFolder(strSimDir & "\TablesOut")
        End If
        Cursor.Current = Cursors.Default

        MsgBox("Simulation '" & strSim & "' saved.", MsgBoxStyle.Information, "ArcSWAT")
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reuses the help window while noclose is set and creates a new one otherwise; the document
    ''' opens at page 1.
    ''' </summary>
    Private Sub m_HelpItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If helpwin Is Nothing Then
            helpwin = New frmHelpMain
        ElseIf Not helpwin.noclose Then
            helpwin = New frmHelpMain
        End If
        helpwin.BringToFront()
        helpwin.Show()
        helpwin.ASPDF_WD.setCurrentPage(1)
    End Sub

    ''' <summary>
    ''' Rebuilds the context menu so its help item is captioned for Read SWAT Output.
    ''' </summary>
    Private Sub frmSwatOutput_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        ContextMenu1.MenuItems.Clear()
        m_strHelpItem = "Get Help: Read SWAT Output"
        m_HelpItem.Text = m_strHelpItem
        m_HelpItemLoc = "SECTION_14_02"
        ContextMenu1.MenuItems.Add(m_HelpItem)
    End Sub

    ''' <summary>
    ''' Clearing noclose before closing makes the next help request create a new window.
    ''' </summary>
    Private Sub frmSwatOutput_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If helpwin IsNot Nothing Then
            helpwin.noclose = False
            helpwin.Close()
        End If
    End Sub

End Class
End Namespace
