' Lets the user change one calibration parameter across stored model input rows and then
' regenerate the matching input text file. On load, the parameter list comes from the autoinpar
' table over the parameter connection, while every read and write of model data goes through the
' input connection. Picking a parameter sets the default operator from its IMET value and, for
' TYPE above 1, fills the subbasin list. Each list's selection handler builds a WHERE fragment
' and, for TYPE 3, fills the next list in the chain of land use, soil and slope. The Update button
' joins the operator, the value and those fragments into one UPDATE statement and runs it. It then
' reloads the input tables and hands the affected one to the matching print routine.
Imports System.ComponentModel
Imports OleDb
Imports SWAT_InputFileGen

Namespace SWAT_RunSwat
Public Class frmManualCal

    ''' <summary>
    ''' Rebuilt on each WriteFile call; it holds one DataTable per input table, named tblSub,
    ''' tblMgt1 and so on, and the tb fields below point into it.
    ''' </summary>
    Public dsSwatInput As DataSet
    ''' <summary>
    ''' Adapter and command are replaced by the load, parameter-change and WriteFile routines, so at
    ''' any moment they reflect only the last query set up.
    ''' </summary>
    Public adpSwatInput As OleDbDataAdapter
    Public cbSwatInput As OleDbCommandBuilder
    ''' <summary>
    ''' Rows of autoinpar with TYPE below 4. Their PARAMETER, TabName, IMET and Type columns drive
    ''' the combo box, the target table, the default operator and the selection scope.
    ''' </summary>
    Public tbInPar As DataTable
    Public cmdSwatInput As OleDbCommand
    ''' <summary>
    ''' tbSub is filled when a parameter with TYPE above 1 is picked and again by WriteFile; the
    ''' other tables here and below are filled only by WriteFile.
    ''' </summary>
    Public tbSol, tbMgt1, tbMgt2, tbSub, tbCrop As DataTable
    Private tbWus As DataTable
    Private tbRte As DataTable
    Private tbHru As DataTable
    Private tbGw As DataTable
    Private tbWgn As DataTable
    Private tbPnd As DataTable
    Private tbSwq As DataTable
    Private tbBsn As DataTable
    Private tbWwq As DataTable
    Private tbChm As DataTable
    Private tbRes As DataTable
    Private tbOps As DataTable
    Private tbSep As DataTable
    ''' <summary>
    ''' WHERE fragments rebuilt by the list selection handlers. Only strSQLSubWhere carries the
    ''' WHERE keyword; the other three are bare bracketed conditions joined to it with AND, so they
    ''' make sense only after a subbasin selection.
    ''' </summary>
    Public strSQLSubWhere, strSQLLuWhere, strSQLSoilWhere, strSQLSlopeWhere As String
    ''' <summary>
    ''' Current SQL operator, one of *, + or =, kept in step with cboOp by the three handlers that
    ''' read its text.
    ''' </summary>
    Dim strOp As String
    ''' <summary>
    ''' TYPE of the selected parameter, stored as text; comparisons with 1, 2 and 3 rely on VB
    ''' converting it to a number. 1 updates every row, 2 limits by subbasin, and 3 limits by
    ''' subbasin, land use, soil and slope.
    ''' </summary>
    Public m_parType As String
    Declare Sub Sleep Lib "kernel32" Alias "Sleep" (ByVal dwMilliseconds As Long)
    Dim m_strHelpItem As String = ""
    ''' <summary>
    ''' A single menu item is reused for the context menu; its text changes on mouse enter, and its
    ''' Click handler is attached once on load.
    ''' </summary>
    Dim m_HelpItem As New MenuItem
    Dim m_HelpItemLoc As String = ""

    Private Sub frmManualCal_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.ContextMenu = ContextMenu1
        m_HelpItem.Text = "Help"
        ContextMenu1.MenuItems.Add(m_HelpItem)
        ' AddHandler runs only here, so rebuilding the menu in MouseEnter keeps the same handler
        ' attached to the same item.
        AddHandler m_HelpItem.Click, AddressOf m_HelpItem_Click

        ' Make SWAT_Input.mdb connection
        cnSwatInput = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & mRunSwat_Variables.m_wsnOutGDB)
        ' This connection is closed by the Exit button; every query, update and table reload in
        ' the form uses it.
        cnSwatInput.Open()

        ' Make Parameter Database connection        
        If cnSwatParam Is Nothing Then
            'This happens when you restart VB (Press Shift-F5)
            'It makes a new connection and so the form works.
            'Otherwise, you need to restart ArcGIS
            cnSwatParam = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & m_wsnSwatGDB)
            cnSwatParam.Open()
        ElseIf cnSwatParam.State = ConnectionState.Closed Then
            'This happens when you close the Define Watershed Parameters Form
            'It will make a conneciton again and you can continue on defining watershed parameters
            cnSwatParam.Open()
        End If

        ' Make cmd object for Parameter Database table called autoinpar
        cmdSwatInput = New OleDbCommand()
        ' Only parameters whose TYPE is below 4 are offered; TYPE later decides how far the update
        ' is narrowed.
        cmdSwatInput.CommandText = "SELECT * FROM autoinpar WHERE TYPE < 4;"
        cmdSwatInput.Connection = cnSwatParam
        ' Make da object for Parameter Database parameters
        adpSwatInput = New OleDbDataAdapter()
        adpSwatInput.SelectCommand = cmdSwatInput
        ' populate the data table
        tbInPar = New DataTable
        adpSwatInput.Fill(tbInPar)

        cboParam.Items.Clear()
        Dim i As Integer
        ' Combo items are the PARAMETER values in row order, so later lookups search tbInPar by
        ' that text rather than by index.
        For i = 0 To tbInPar.Rows.Count - 1
            cboParam.Items.Add(tbInPar.Rows(i)("PARAMETER"))
        Next
        ' Setting the index raises cboOp_SelectedValueChanged, which sets strOp from whichever
        ' operator is first in the list before any parameter is chosen.
        cboOp.SelectedIndex = 0


    End Sub

    ''' <summary>
    ''' Validates the selection for the parameter's TYPE, turns the operator and value into SQL, and
    ''' applies one UPDATE to the parameter's table. It then rewrites that table's input file.
    ''' Checks run in a fixed order, and the first failure shows a message and leaves the database
    ''' untouched.
    ''' </summary>
    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdate.Click

        Dim strSQLCom As String
        ' The command is created before the SQL text exists; its CommandText is assigned just
        ' before execution.
        Dim swatcmd As New OleDbCommand(strSQLCom, cnSwatInput)
        Dim i As Integer
        Dim arrRows() As DataRow
        Dim strField, strTable, strSecWhere As String


        ' TYPE 2 needs subbasins. TYPE 3 needs a choice in all four lists, because its WHERE
        ' clause joins all four fragments. TYPE 1 skips these checks.
        If m_parType = 2 Then
            If lstSubbasins.SelectedItems.Count < 1 Then
                MsgBox("You must select at least 1 subbasin.", MsgBoxStyle.Information, "ArcSWAT")
                Exit Sub
            End If
        ElseIf m_parType = 3 Then
            If lstSubbasins.SelectedItems.Count < 1 Then
                MsgBox("You must select at least 1 subbasin.", MsgBoxStyle.Information, "ArcSWAT")
                Exit Sub
            End If
            If lstLandUse.SelectedItems.Count < 1 Then
                MsgBox("You must select at least 1 land use.", MsgBoxStyle.Information, "ArcSWAT")
                Exit Sub
            End If
            If lstSoils.SelectedItems.Count < 1 Then
                MsgBox("You must select at least 1 soil.", MsgBoxStyle.Information, "ArcSWAT")
                Exit Sub
            End If
            If lstSlope.SelectedItems.Count < 1 Then
                MsgBox("You must select at least 1 slope.", MsgBoxStyle.Information, "ArcSWAT")
                Exit Sub
            End If
        End If

        ' The operator is re-read from the combo text rather than taken from strOp, so a blank or
        ' edited operator box stops the update.
        If cboOp.Text = "Multiply By" Then
            strOp = "*"
        ElseIf cboOp.Text = "Add" Then
            strOp = "+"
        ElseIf cboOp.Text = "Replace Value" Then
            strOp = "="
        Else
            MsgBox("You must select a mathematical opetator.", MsgBoxStyle.Information, "ArcSWAT")
            Exit Sub
        End If

        ' IsNumeric guards the Val call below; without it, Val would turn text such as abc into 0
        ' and the update would still run.
        If Not IsNumeric(txtVal.Text) Then
            MsgBox("You must enter a numeric value.", MsgBoxStyle.Information, "ArcSWAT")
            Exit Sub
        End If

        'Find the table and field I want to update
        If cboParam.SelectedItem = "Slope" Then
            ' The Slope parameter is stored in the HRU_SLP column, while its table still comes
            ' from the autoinpar row named Slope.
            strField = "HRU_SLP"
        Else
            strField = cboParam.SelectedItem
        End If
        ' One autoinpar row is expected per PARAMETER; only the first match is used, and its
        ' TabName names the table to update and the file to rewrite.
        arrRows = tbInPar.Select("PARAMETER = '" & cboParam.SelectedItem & "'")
        strTable = arrRows(0)("TabName")

        'Setup the update string to deal with the sol and chem tables
        If strTable <> "SOL" And strTable <> "CHM" Then
            ' For field F in table T with Multiply By and value 1.1, this yields UPDATE T SET F =
            ' [F]*  1.1, since Str puts a leading space before positive numbers. Replace Value
            ' gives SET F =  1.1.
            strSQLCom = "UPDATE " & strTable & " SET " & strField & " = "
            If strOp = "=" Then
                ' Str writes the number with a point, whatever the user's locale.
                strSQLCom = strSQLCom & Str(Val(txtVal.Text))
            Else
                strSQLCom = strSQLCom & "[" & strField & "]" & strOp & " " & Str(Val(txtVal.Text))
            End If

        Else 'The SOL and the CHEM tables
            ' SOL and CHM keep one column per numbered slot, 1 to 10 after the field name, so the
            ' same operation is repeated for each. With Add and 2, the statement becomes SET F1 =
            ' [F1]+  2, F2 = [F2]+  2, and so on up to F10.
            i = 1
            strSQLCom = "UPDATE " & strTable & " SET " & strField & i & " = "
            Do While i <= 10
                ' The first assignment is already prefixed by the SET clause above; later ones add
                ' their own comma and column name.
                If i = 1 Then
                    If strOp = "=" Then
                        strSQLCom = strSQLCom & Str(Val(txtVal.Text))
                    Else
                        strSQLCom = strSQLCom & "[" & strField & i & "]" & strOp & " " & Str(Val(txtVal.Text))
                    End If
                Else
                    strSQLCom = strSQLCom & ", " & strField & i & " = "
                    If strOp = "=" Then
                        strSQLCom = strSQLCom & Str(Val(txtVal.Text))
                    Else
                        strSQLCom = strSQLCom & "[" & strField & i & "]" & strOp & " " & Str(Val(txtVal.Text))
                    End If
                End If
                i = i + 1
            Loop
        End If

        strSecWhere = ""
        ' TYPE 1 leaves the WHERE empty, so every row in the table changes.
        If m_parType = 1 Then
            strSecWhere = ""
        ElseIf m_parType = 2 Then
            strSecWhere = strSQLSubWhere
        ElseIf m_parType = 3 Then
            ' Example: subbasins 3 and 5, land use L, and All for soil and slope give WHERE (
            ' SUBBASIN = 3 OR SUBBASIN = 5 ) AND ( LANDUSE = 'L') AND ( SOIL Like '%' ) AND (
            ' SLOPE_CD Like '%' ).
            strSecWhere = strSQLSubWhere & " AND " & strSQLLuWhere & " AND " & strSQLSoilWhere & " AND " & strSQLSlopeWhere
        End If
        strSQLCom = strSQLCom & strSecWhere & ";"

        swatcmd.CommandText = strSQLCom
        ' WriteFile reloads the tables after this, so the printed file reflects the rows just
        ' changed.
        swatcmd.ExecuteNonQuery()

        'Now write the file
        Call WriteFile(strTable)

        MsgBox("Parameter Successfully Changed!", MsgBoxStyle.Information, "ArcSWAT")

    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        ' Only the input connection is closed here; the parameter connection is left as is, and
        ' Load reopens it if it is found closed.
        cnSwatInput.Close()

        Me.Close()

    End Sub

    ''' <summary>
    ''' Resets the operator and selection lists for the newly chosen parameter. IMET 1 picks Add,
    ''' IMET 3 picks Multiply By, and any other value falls back to Replace Value.
    ''' </summary>
    Private Sub cboParam_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboParam.SelectedValueChanged
        Dim arrPar() As DataRow
        Dim i, op As Integer

        arrPar = tbInPar.Select("PARAMETER = '" & cboParam.SelectedItem & "'")
        op = arrPar(0)("IMET")
        ' Type also controls whether the subbasin list is filled below and which checks
        ' cmdUpdate_Click applies.
        m_parType = arrPar(0)("Type")

        'Valid values for IMET are 1 (add), 2 (absolute), and 3 (percent change)
        If op = 1 Then
            cboOp.SelectedItem = "Add"
            strOp = "+"
        ElseIf op = 3 Then
            cboOp.SelectedItem = "Multiply By"
            strOp = "*"
        Else
            cboOp.SelectedItem = "Replace Value"
            strOp = "="
        End If

        ' All four lists are emptied, so any earlier selection has to be made again for the new
        ' parameter.
        lstSubbasins.Items.Clear()
        lstLandUse.Items.Clear()
        lstSoils.Items.Clear()
        lstSlope.Items.Clear()

        ' For TYPE 2 and 3, the subbasin list is refilled from the sub table with an All entry at
        ' index 0, then each SUBBASIN value in query order. The Pop routines treat index 0 as All.
        If m_parType > 1 Then
            grpSelected.Enabled = True
            cmdSwatInput = New OleDbCommand("SELECT * FROM sub;", cnSwatInput)
            cmdSwatInput.CommandTimeout = 30
            adpSwatInput = New OleDbDataAdapter()
            adpSwatInput.SelectCommand = cmdSwatInput

            tbSub = New DataTable
            adpSwatInput.Fill(tbSub)

            lstSubbasins.Enabled = True
            lstSubbasins.Items.Add("All")
            For i = 0 To tbSub.Rows.Count - 1
                lstSubbasins.Items.Add(tbSub.Rows(i)("SUBBASIN"))
            Next
        Else
            grpSelected.Enabled = True

        End If

        ' The example label is refreshed only when a parameter is shown; parameter P with Multiply
        ' By and value 1.2 reads e.g., P * 1.2.
        If cboParam.Text = "" Then

        Else
            lblEx.Text = "e.g., " & cboParam.Text & " " & strOp & " " & txtVal.Text

        End If

    End Sub

    ''' <summary>
    ''' Keeps strOp and the example label in step with the operator box; an unknown operator text
    ''' clears the label and leaves strOp as it was.
    ''' </summary>
    Private Sub cboOp_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboOp.SelectedValueChanged

        'Valid values for IMET are 1 (add), 2 (absolute), and 3 (percent change)
        If cboOp.Text = "Multiply By" Then
            strOp = "*"
        ElseIf cboOp.Text = "Add" Then
            strOp = "+"
        ElseIf cboOp.Text = "Replace Value" Then
            strOp = "="
        Else
            lblEx.Text = ""
            Exit Sub
        End If

        If cboParam.Text = "" Then
        Else
            lblEx.Text = "e.g., " & cboParam.Text & " " & strOp & " " & txtVal.Text
        End If
    End Sub

    Private Sub txtVal_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtVal.TextChanged
        'Routine to control if text is able to be entered into the textbox, will disable the button otherwise
        'Valid values for IMET are 1 (add), 2 (absolute), and 3 (percent change)
        If cboOp.Text = "Multiply By" Then
            strOp = "*"
        ElseIf cboOp.Text = "Add" Then
            strOp = "+"
        ElseIf cboOp.Text = "Replace Value" Then
            strOp = "="
        Else
            lblEx.Text = ""
            Exit Sub
        End If


        ' The Update button is enabled only when a parameter and a non-empty value are both
        ' present; numeric checking is left to cmdUpdate_Click. With an unknown operator the
        ' method exits above, and the button keeps its previous state.
        If cboParam.Text = "" Then
            cmdUpdate.Enabled = False
        Else
            If txtVal.Text = "" Then
                cmdUpdate.Enabled = False
            Else
                cmdUpdate.Enabled = True
            End If
            lblEx.Text = "e.g., " & cboParam.Text & " " & strOp & " " & txtVal.Text
        End If

    End Sub

    ''' <summary>
    ''' Each list handler passes the form's own controls to its Pop routine, so a new selection
    ''' rebuilds that list's fragment and refills the list after it.
    ''' </summary>
    Private Sub lstSubbasins_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSubbasins.SelectedValueChanged
        Call lstSubbasins_Pop(lstSubbasins, lstLandUse, lstSoils)
    End Sub

    ''' <summary>
    ''' Builds strSQLSubWhere from the subbasin list and, for TYPE 3, fills the land use list with
    ''' the distinct LANDUSE values of hru rows in those subbasins.
    ''' </summary>
    Sub lstSubbasins_Pop(ByRef lstSubbasins As ListBox, ByRef lstLandUse As ListBox, ByRef lstSoils As ListBox)
        Dim i As Integer

        strSQLSubWhere = ""
        ' The fragment is reset first, so an empty selection leaves no subbasin filter and the
        ' method stops there.
        If lstSubbasins.SelectedIndices.Count = 0 Then Exit Sub
        If m_parType = 2 Or m_parType = 3 Then
            'Sub
            If lstSubbasins.SelectedIndices(0) = 0 Then
                strSQLSubWhere = " WHERE ( SUBBASIN >= 0 )"
            Else
                Dim iCount As Integer = 0
                strSQLSubWhere = " WHERE ("
                ' Subbasins are compared as numbers, so values go in unquoted: picks 3 and 5 give
                ' WHERE ( SUBBASIN = 3 OR SUBBASIN = 5 ).
                For i = 0 To lstSubbasins.SelectedItems.Count - 1
                    If iCount = 0 Then
                        strSQLSubWhere = strSQLSubWhere & " SUBBASIN = " & lstSubbasins.SelectedItems(i)
                    Else
                        strSQLSubWhere = strSQLSubWhere & " OR SUBBASIN = " & lstSubbasins.SelectedItems(i)
                    End If
                    iCount = iCount + 1
                Next
                strSQLSubWhere = strSQLSubWhere & " )"
            End If
        Else
            'No sub
            If lstSubbasins.SelectedIndices(0) = 0 Then
                ' For other TYPE values the list is matched against CPNM as quoted text. All
                ' expands to every item after index 0 rather than a wildcard, and embedded single
                ' quotes are doubled.
                Dim iCount As Integer = 0
                strSQLSubWhere = " WHERE ("
                For i = 1 To lstSubbasins.Items.Count - 1
                    If iCount = 0 Then
                        strSQLSubWhere = strSQLSubWhere & " CPNM = '" & Replace(Convert.ToString(lstSubbasins.Items(i)), "'", "''") & "'"
                    Else
                        strSQLSubWhere = strSQLSubWhere & " OR CPNM = '" & Replace(Convert.ToString(lstSubbasins.Items(i)), "'", "''") & "'"
                    End If
                    iCount = iCount + 1
                Next
                strSQLSubWhere = strSQLSubWhere & " )"
            Else
                Dim iCount As Integer = 0
                strSQLSubWhere = " WHERE ("
                ' Only the selected items are listed, each quoted with single quotes doubled, so a
                ' value a'b becomes 'a''b'.
                For i = 0 To lstSubbasins.SelectedItems.Count - 1
                    If iCount = 0 Then
                        strSQLSubWhere = strSQLSubWhere & " CPNM = '" & Replace(Convert.ToString(lstSubbasins.SelectedItems(i)), "'", "''") & "'"
                    Else
                        strSQLSubWhere = strSQLSubWhere & " OR CPNM = '" & Replace(Convert.ToString(lstSubbasins.SelectedItems(i)), "'", "''") & "'"
                    End If
                    iCount = iCount + 1
                Next
                strSQLSubWhere = strSQLSubWhere & " )"
            End If
        End If


        If m_parType = 3 Then
            'SQL: Find all LU types for selected subbasins
            Dim cmdtemp As OleDbCommand
            Dim da As OleDbDataAdapter
            Dim dstemp As DataSet
            Dim dt As DataTable

            ' GROUP BY with ORDER BY yields each land use once, sorted, within the chosen
            ' subbasins.
            cmdtemp = New OleDbCommand("SELECT LANDUSE FROM hru" & strSQLSubWhere & " GROUP BY LANDUSE ORDER BY LANDUSE;", cnSwatInput)

            cmdtemp.CommandTimeout = 30
            da = New OleDbDataAdapter
            da.SelectCommand = cmdtemp
            dstemp = New DataSet
            da.Fill(dstemp, "tblLandUse")
            dt = dstemp.Tables("tblLandUse")

            ' Soils and slopes are cleared because their choices depended on the old land use
            ' list.
            lstLandUse.Items.Clear()
            lstSoils.Items.Clear()
            lstSlope.Items.Clear()
            lstLandUse.Items.Add("All")
            For i = 0 To dt.Rows.Count - 1
                lstLandUse.Items.Add(dt.Rows(i)("LANDUSE"))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds strSQLLuWhere and fills the soil list with the distinct SOIL values of hru rows for
    ''' the chosen subbasins and land uses. It needs strSQLSubWhere to be set already, since that
    ''' fragment supplies the WHERE keyword that the AND joins onto.
    ''' </summary>
    Sub lstLandUse_Pop(ByRef lstLandUse As ListBox, ByRef lstSoils As ListBox)
        Dim i As Integer

        strSQLLuWhere = ""
        If lstLandUse.SelectedIndices.Count = 0 Then Exit Sub
        ' All at index 0 becomes a LIKE '%' test instead of a list of every land use.
        If lstLandUse.SelectedIndices(0) = 0 Then
            strSQLLuWhere = "( LANDUSE Like '%' )"
        Else
            Dim iCount As Integer = 0
            strSQLLuWhere = ""
            ' Picks are joined with OR inside one pair of brackets, for example ( LANDUSE = 'A' OR
            ' LANDUSE = 'B').
            For i = 0 To lstLandUse.SelectedItems.Count - 1
                If iCount = 0 Then
                    strSQLLuWhere = strSQLLuWhere & "( LANDUSE = '" & Replace(Convert.ToString(lstLandUse.SelectedItems(i)), "'", "''") & "'"
                Else
                    strSQLLuWhere = strSQLLuWhere & " OR LANDUSE = '" & Replace(Convert.ToString(lstLandUse.SelectedItems(i)), "'", "''") & "'"
                End If
                iCount = iCount + 1
            Next
            strSQLLuWhere = strSQLLuWhere & ")"
        End If

        'SQL: Find all soils for selected subbasins and land uses
        Dim cmdtemp As OleDbCommand
        Dim da As OleDbDataAdapter
        Dim dstemp As DataSet
        Dim dt As DataTable

        ' The subbasin and land use filters together narrow the soil query to hru rows matching
        ' both.
        cmdtemp = New OleDbCommand("SELECT SOIL FROM hru" & strSQLSubWhere & " AND " & strSQLLuWhere & " GROUP BY SOIL ORDER BY SOIL;", cnSwatInput)
        cmdtemp.CommandTimeout = 30
        da = New OleDbDataAdapter
        da.SelectCommand = cmdtemp
        dstemp = New DataSet
        da.Fill(dstemp, "tblSoil")
        dt = dstemp.Tables("tblSoil")

        ' Slopes are cleared because they depend on the soil choice.
        lstSoils.Items.Clear()
        lstSlope.Items.Clear()
        lstSoils.Items.Add("All")
        For i = 0 To dt.Rows.Count - 1
            lstSoils.Items.Add(dt.Rows(i)("SOIL"))
        Next
    End Sub

    ''' <summary>
    ''' Follows the same pattern one level down. It builds strSQLSoilWhere and fills the slope list
    ''' with distinct SLOPE_CD values of hru rows matching the subbasin, land use and soil
    ''' fragments, so both earlier fragments must already be set.
    ''' </summary>
    Sub lstSoils_Pop(ByRef lstSoils As ListBox, ByRef lstSlope As ListBox)
        Dim i As Integer

        strSQLSoilWhere = ""
        If lstSoils.SelectedIndices.Count = 0 Then Exit Sub
        If lstSoils.SelectedIndices(0) = 0 Then
            strSQLSoilWhere = "( SOIL Like '%' )"
        Else
            Dim iCount As Integer = 0
            strSQLSoilWhere = ""
            For i = 0 To lstSoils.SelectedItems.Count - 1
                If iCount = 0 Then
                    strSQLSoilWhere = strSQLSoilWhere & "( SOIL = '" & Replace(Convert.ToString(lstSoils.SelectedItems(i)), "'", "''") & "'"
                Else
                    strSQLSoilWhere = strSQLSoilWhere & " OR SOIL = '" & Replace(Convert.ToString(lstSoils.SelectedItems(i)), "'", "''") & "'"
                End If
                iCount = iCount + 1
            Next
            strSQLSoilWhere = strSQLSoilWhere & ")"
        End If

        'SQL: Find all slopes for selected subbasins, land uses, and soils
        Dim cmdtemp As OleDbCommand
        Dim da As OleDbDataAdapter
        Dim dstemp As DataSet
        Dim dt As DataTable

        ' Three fragments are chained with AND after the subbasin WHERE; an empty land use
        ' fragment here would leave a dangling AND.
        cmdtemp = New OleDbCommand("SELECT SLOPE_CD FROM hru" & strSQLSubWhere & " AND " & strSQLLuWhere & " AND " & strSQLSoilWhere & " GROUP BY SLOPE_CD ORDER BY SLOPE_CD;", cnSwatInput)
        cmdtemp.CommandTimeout = 30
        da = New OleDbDataAdapter
        da.SelectCommand = cmdtemp
        dstemp = New DataSet
        da.Fill(dstemp, "tblSlope")
        dt = dstemp.Tables("tblSlope")

        lstSlope.Items.Clear()
        lstSlope.Items.Add("All")
        For i = 0 To dt.Rows.Count - 1
            lstSlope.Items.Add(dt.Rows(i)("SLOPE_CD"))
        Next


    End Sub
    ''' <summary>
    ''' The last step of the chain only builds strSQLSlopeWhere and runs no query, since no list
    ''' depends on slope. SLOPE_CD values are quoted as text, like land use and soil.
    ''' </summary>
    Sub lstSlope_Pop(ByRef lstSlope As ListBox)
        Dim i As Integer

        strSQLSlopeWhere = ""
        If lstSlope.SelectedIndices.Count = 0 Then Exit Sub
        If lstSlope.SelectedIndices(0) = 0 Then
            strSQLSlopeWhere = "( SLOPE_CD Like '%' )"
        Else
            Dim iCount As Integer = 0
            strSQLSlopeWhere = ""
            For i = 0 To lstSlope.SelectedItems.Count - 1
                If iCount = 0 Then
                    strSQLSlopeWhere = strSQLSlopeWhere & "( SLOPE_CD = '" & Replace(Convert.ToString(lstSlope.SelectedItems(i)), "'", "''") & "'"
                Else
                    strSQLSlopeWhere = strSQLSlopeWhere & " OR SLOPE_CD = '" & Replace(Convert.ToString(lstSlope.SelectedItems(i)), "'", "''") & "'"
                End If
                iCount = iCount + 1
            Next
            strSQLSlopeWhere = strSQLSlopeWhere & ")"
        End If
    End Sub

    Private Sub lstLandUse_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstLandUse.SelectedValueChanged
        Call lstLandUse_Pop(lstLandUse, lstSoils)

    End Sub

    Private Sub lstSoils_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSoils.SelectedValueChanged
        Call lstSoils_Pop(lstSoils, lstSlope)

    End Sub

    Private Sub lstSlope_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSlope.SelectedValueChanged
        Call lstSlope_Pop(lstSlope)

    End Sub
    ''' <summary>
    ''' Reloads the input tables into a new DataSet, then calls the print routine matching strFile,
    ''' which is the TabName of the updated table. Several tables are read because some print
    ''' routines take more than one.
    ''' </summary>
    Private Sub WriteFile(ByVal strFile As String)

        'Make OleDbCommand object for SWAT_Input Database table called sub
        ' table is needed to write .sub, .rte, and .bsn files.
        cmdSwatInput = New OleDbCommand("SELECT * FROM sub;", cnSwatInput)
        cmdSwatInput.CommandTimeout = 30
        ' Make da object for SWAT_Input Database 
        adpSwatInput = New OleDbDataAdapter()
        adpSwatInput.SelectCommand = cmdSwatInput
        ' populate the data set
        dsSwatInput = New DataSet
        adpSwatInput.Fill(dsSwatInput, "tblSub")
        ' reference tables
        tbSub = dsSwatInput.Tables("tblSub")

        'Make OleDbCommand object for SWAT_Input Database table called mgt1
        ' table is needed to write .mgt files.
        cmdSwatInput = New OleDbCommand("SELECT * FROM mgt1 ORDER BY SUBBASIN, HRU;", cnSwatInput)
        cmdSwatInput.CommandTimeout = 30
        adpSwatInput.SelectCommand = cmdSwatInput
        adpSwatInput.Fill(dsSwatInput, "tblMgt1")
        tbMgt1 = dsSwatInput.Tables("tblMgt1")

        'Make OleDbCommand object for SWAT_Input Database table called mgt2
        ' table is needed to write .mgt files.
        cmdSwatInput = New OleDbCommand("SELECT * FROM mgt2 ORDER BY SUBBASIN, HRU, [YEAR], [MONTH], [DAY], HUSC, MGT_OP;", cnSwatInput)
        cmdSwatInput.CommandTimeout = 30
        adpSwatInput.SelectCommand = cmdSwatInput
        adpSwatInput.Fill(dsSwatInput, "tblMgt2")
        tbMgt2 = dsSwatInput.Tables("tblMgt2")

        'Make OleDbCommand object for SWAT_Input Database table called wus
        ' table is needed to write .hru files.
        cmdSwatInput = New OleDbCommand("SELECT * FROM wus;", cnSwatInput)
        cmdSwatInput.CommandTimeout = 30

        adpSwatInput.SelectCommand = cmdSwatInput
        adpSwatInput.Fill(dsSwatInput, "tblWus")
        tbWus = dsSwatInput.Tables("tblWus")

        'Make OleDbCommand object for SWAT_Input Database table called rte
        ' table is needed to build .rte files.
        cmdSwatInput = New OleDbCommand("SELECT * FROM rte;", cnSwatInput)
        cmdSwatInput.CommandTimeout = 30
        adpSwatInput.SelectCommand = cmdSwatInput
        adpSwatInput.Fill(dsSwatInput, "tblRte")
        tbRte = dsSwatInput.Tables("tblRte")

        ' table is needed to build .hru files.
        cmdSwatInput = New OleDbCommand("SELECT * FROM hru;", cnSwatInput)
        cmdSwatInput.CommandTimeout = 30
        adpSwatInput.SelectCommand = cmdSwatInput
        adpSwatInput.Fill(dsSwatInput, "tblHru")
        tbHru = dsSwatInput.Tables("tblHru")

        'Make OleDbCommand object for SWAT_Input Database table called gw
        cmdSwatInput = New OleDbCommand("SELECT * FROM gw;", cnSwatInput)
        cmdSwatInput.CommandTimeout = 30
        adpSwatInput.SelectCommand = cmdSwatInput
        adpSwatInput.Fill(dsSwatInput, "tblGw")
        tbGw = dsSwatInput.Tables("tblGw")

        'Make OleDbCommand object for SWAT_Input Database table called wgn
        cmdSwatInput = New OleDbCommand("SELECT * FROM wgn;", cnSwatInput)
        cmdSwatInput.CommandTimeout = 30
        adpSwatInput.SelectCommand = cmdSwatInput
        adpSwatInput.Fill(dsSwatInput, "tblWgn")
        tbWgn = dsSwatInput.Tables("tblWgn")

        'Make OleDbCommand object for SWAT_Input Database table called pnd
        cmdSwatInput = New OleDbCommand("SELECT * FROM pnd;", cnSwatInput)
        cmdSwatInput.CommandTimeout = 30
        adpSwatInput.SelectCommand = cmdSwatInput
        adpSwatInput.Fill(dsSwatInput, "tblPnd")
        tbPnd = dsSwatInput.Tables("tblPnd")

        'Make OleDbCommand object for SWAT_Input Database table called swq
        cmdSwatInput = New OleDbCommand("SELECT * FROM swq;", cnSwatInput)
        cmdSwatInput.CommandTimeout = 30
        adpSwatInput.SelectCommand = cmdSwatInput
        adpSwatInput.Fill(dsSwatInput, "tblSwq")
        tbSwq = dsSwatInput.Tables("tblSwq")

        'Make OleDbCommand object for SWAT_Input Database table called sol
        cmdSwatInput = New OleDbCommand("SELECT * FROM sol;", cnSwatInput)
        cmdSwatInput.CommandTimeout = 30
        adpSwatInput.SelectCommand = cmdSwatInput
        adpSwatInput.Fill(dsSwatInput, "tblSol")
        tbSol = dsSwatInput.Tables("tblSol")

        ' table is needed to build .bsn file
        cmdSwatInput = New OleDbCommand("SELECT * FROM bsn;", cnSwatInput)
        cmdSwatInput.CommandTimeout = 30
        adpSwatInput.SelectCommand = cmdSwatInput
        adpSwatInput.Fill(dsSwatInput, "tblBsn")
        tbBsn = dsSwatInput.Tables("tblBsn")

        'Make OleDbCommand object for SWAT_Input Database table called wwq
        cmdSwatInput = New OleDbCommand("SELECT * FROM wwq;", cnSwatInput)
        cmdSwatInput.CommandTimeout = 30
        adpSwatInput.SelectCommand = cmdSwatInput
        adpSwatInput.Fill(dsSwatInput, "tblWwq")
        tbWwq = dsSwatInput.Tables("tblWwq")

        cmdSwatInput = New OleDbCommand("SELECT * FROM chm;", cnSwatInput)
        cmdSwatInput.CommandTimeout = 30
        adpSwatInput.SelectCommand = cmdSwatInput
        adpSwatInput.Fill(dsSwatInput, "tblChm")
        tbChm = dsSwatInput.Tables("tblChm")

        cmdSwatInput = New OleDbCommand("SELECT * FROM res;", cnSwatInput)
        cmdSwatInput.CommandTimeout = 30
        adpSwatInput.SelectCommand = cmdSwatInput
        adpSwatInput.Fill(dsSwatInput, "tblRes")
        tbRes = dsSwatInput.Tables("tblRes")

        'Make OleDbCommand object for SWAT_Input Database table called ops
        cmdSwatInput = New OleDbCommand("SELECT * FROM ops;", cnSwatInput)
        cmdSwatInput.CommandTimeout = 30
        adpSwatInput.SelectCommand = cmdSwatInput
        adpSwatInput.Fill(dsSwatInput, "tblOps")
        tbOps = dsSwatInput.Tables("tblOps")

        'Make OleDbCommand object for SWAT_Input Database table called sep
        cmdSwatInput = New OleDbCommand("SELECT * FROM sep;", cnSwatInput)
        cmdSwatInput.CommandTimeout = 30
        adpSwatInput.SelectCommand = cmdSwatInput
        adpSwatInput.Fill(dsSwatInput, "tblSep")
        tbSep = dsSwatInput.Tables("tblSep")

        ' strFile is matched exactly against these names; a TabName not listed here still gets its
        ' database update, but no file is printed.
        Select Case strFile
            Case "SOL"
                Call mPrintInputFiles2005.PrintSolFile(tbSol)
            Case "WGN"
                Call mPrintInputFiles2005.PrintWgnFile(tbWgn)
            Case "SUB"
                ' The sub print also receives the ops and sep tables.
                Call mPrintInputFiles2005.PrintSubFile(tbSub, tbOps, tbSep)
            Case "HRU"
                Call mPrintInputFiles2005.PrintHruFile(tbHru)
            Case "RTE"
                Call mPrintInputFiles2005.PrintRteFile(tbRte)
            Case "GW"
                Call mPrintInputFiles2005.PrintGwFile(tbGw)
            Case "WUS"
                Call mPrintInputFiles2005.PrintWusFile(tbWus)
            Case "MGT1"
                ' An update to either management table rewrites the management output from both
                ' tables together.
                Call mPrintInputFiles2005.PrintMGTFile(tbMgt1, tbMgt2)
            Case "MGT2"
                Call mPrintInputFiles2005.PrintMGTFile(tbMgt1, tbMgt2)
            Case "CHM"
                Call mPrintInputFiles2005.PrintChmFile(tbChm)
            Case "PND"
                Call mPrintInputFiles2005.PrintPndFile(tbPnd)

            Case "SWQ"
                Call mPrintInputFiles2005.PrintSwqFile(tbSwq)

            Case "BSN"
                Call mPrintInputFiles2005.PrintBsnFile(tbBsn)

            Case "WWQ"
                Call mPrintInputFiles2005.PrintWwqFile(tbWwq)
        End Select

    End Sub
    ''' <summary>
    ''' Creates a help window when none exists or the existing one has noclose set to False;
    ''' otherwise it reuses the window. It then shows the window at page 1.
    ''' </summary>
    Private Sub m_HelpItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        'Show the help file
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
    ''' The context menu is rebuilt on each mouse entry, relabelling the single help item for this
    ''' form and recording its help section.
    ''' </summary>
    Private Sub frmManualCal_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        'Show the right mouse-click help
        ContextMenu1.MenuItems.Clear()
        m_strHelpItem = "Get Help: Manual Calibration Helper"
        m_HelpItem.Text = m_strHelpItem
        m_HelpItemLoc = "SECTION_14_04"
        ContextMenu1.MenuItems.Add(m_HelpItem)
    End Sub

    Private Sub frmManualCal_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        'This routine will make sure no further helpwindows are open when the form closes,
        'Useful if the pdf is left open
        If helpwin Is Nothing Then
        Else
            ' noclose is cleared before Close, and m_HelpItem_Click treats a window with noclose
            ' False as one to replace with a new one.
            helpwin.noclose = False
            helpwin.Close()
        End If

    End Sub
End Class
End Namespace
