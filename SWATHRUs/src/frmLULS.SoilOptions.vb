' Handles the soil data options of frmLULS, each filling FlexGridSoils from the joined soil grid
' table pJoinCVAT2. Both the user soil and SSURGO options do nothing until that join exists, reset
' the grid to two columns and add one column through LUGridShp.AddColToFlexGrid. They record the
' choice in LULSvariables.sSoilOption, which FlexGridSoils_Click checks: only under "name" does a
' click on a cell open the user soil chooser. Before its column is shown, the SSURGO option may
' first write each grid VALUE into the Mukey field of a table opened from the tables folder.
Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Geodatabase
Partial Friend Class frmLULS
	Inherits System.Windows.Forms.Form

    Private Sub optUserSoil_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optUserSoil.Click
        Try
            ' Without the joined table there is no column to show, so the option click is ignored.
            If LULSvariables.pJoinCVAT2 Is Nothing Then Exit Sub
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            ' Cols is cut to two before the column is added, which drops any columns past the
            ' second left from an earlier option.
            FlexGridSoils.Cols = 2
            LUGridShp.AddColToFlexGrid("Name", LULSvariables.pJoinCVAT2)
            cmdLookUpLS.Enabled = True
            cmdReclassify2.Enabled = True
            bReclassLS = False
            ' FlexGridSoils_Click opens the user soil chooser only while this is "name".
            LULSvariables.sSoilOption = "name"

            System.Windows.Forms.Cursor.Current = Cursors.Default
            cmdLookUpLS.Enabled = True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "ArcSWAT")

        End Try
    End Sub


    'Define the user soil of one grid value by hand: a click on its Name cell opens the user soil
    'chooser, which writes the chosen soil into FlexGridSoils(iCellRow2, iCellCol2)
    Private Sub FlexGridSoils_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlexGridSoils.Click
        On Error GoTo ErrHandler
        iCellRow2 = FlexGridSoils.Row
        iCellCol2 = FlexGridSoils.Col
        ' Clicks on row 0, on any column but 2, or under any option other than "name" are ignored.
        If iCellRow2 < 1 Or iCellCol2 <> 2 Or LULSvariables.sSoilOption <> "name" Then Exit Sub

        frmChoose3Form = New frmChoose3
        ' ShowDialog blocks until the chooser closes, and frmChoose3 then uses iCellRow2 and
        ' iCellCol2 set above.
        frmChoose3Form.ShowDialog()
        Exit Sub
ErrHandler:
        MsgBox(Err.Description)
    End Sub

    Private Sub optSSURGO_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optSSURGO.Click
        Try
            If LULSvariables.pJoinCVAT2 Is Nothing Then Exit Sub
            Dim iField As Integer
            Dim iValue As Integer
            Dim i As Integer
            Dim pWorksFact As IWorkspaceFactory
            Dim pFWksp As IFeatureWorkspace
            Dim pWksp As IWorkspace
            Dim pcrow As IRow
            Dim ptable As ITable
            Dim pValueCurs As ICursor
            Dim pvRow As IRow
            pWorksFact = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory
            ' sTablesLocation is opened as a shapefile workspace, so sTableLSJoinName is looked up
            ' as a table file inside that folder.
            pWksp = pWorksFact.OpenFromFile(LULSvariables.sTablesLocation, 0)
            pFWksp = CType(pWksp, IFeatureWorkspace)
            ptable = pFWksp.OpenTable(LULSvariables.sTableLSJoinName)
            i = LULSvariables.pJoinCVAT2.RowCount(Nothing)

            '   check to see if mukey is a field. If so, then this must be a gdb and the mukey must be
            '   added manually
            iField = ptable.FindField("Mukey")

            iValue = LULSvariables.pJoinCVAT2.FindField("VALUE")

            ' Only the first row is checked. If its Mukey is blank, every row is filled;
            ' otherwise the table is left as it is.
            pcrow = ptable.GetRow(0)
            ' Appending "" turns a null field value into an empty string, so a null Mukey counts
            ' as blank.
            If Trim(pcrow.Value(iField) & "") = "" Then
                pcrow = Nothing
                ' A Nothing filter makes the update cursor walk every row of the table.
                pValueCurs = ptable.Update(Nothing, False)
                Try
                    pcrow = pValueCurs.NextRow
                    Do Until pcrow Is Nothing
                        ' Column 0 holds a row ID of pJoinCVAT2; if it holds 5, the VALUE of the
                        ' joined row with ID 5 is stored as text in this row's Mukey.
                        i = pcrow.Value(0)
                        pvRow = LULSvariables.pJoinCVAT2.GetRow(i)
                        pcrow.Value(iField) = CStr(pvRow.Value(iValue))
                        pValueCurs.UpdateRow(pcrow)
                        pcrow = pValueCurs.NextRow
                    Loop
                Finally
                    ' The COM cursor is released in Finally, so it is let go even when an update
                    ' fails partway.
                    If System.Runtime.InteropServices.Marshal.IsComObject(pValueCurs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pValueCurs)
                    pValueCurs = Nothing
                End Try
                pcrow = Nothing
                ptable = Nothing
                pvRow = Nothing
            End If

            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor


            FlexGridSoils.Cols = 2
            ' The Mukey column is shown instead of Name, and "ssurgo" below makes
            ' FlexGridSoils_Click ignore clicks.
            LUGridShp.AddColToFlexGrid("Mukey", LULSvariables.pJoinCVAT2)
            cmdLookUpLS.Enabled = True
            cmdReclassify2.Enabled = True
            bReclassLS = False
            LULSvariables.sSoilOption = "ssurgo"
            System.Windows.Forms.Cursor.Current = Cursors.Default
            ' cmdLookUpLS ends up disabled under SSURGO, although it was enabled a few lines
            ' earlier; the user soil option leaves it enabled.
            cmdLookUpLS.Enabled = False
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub

    Private Sub optStatsgo_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optStatsgo.CheckedChanged
        ' Unchecking both locks and empties the STATSGO box, so no earlier STATSGO choice stays in
        ' it.
        If optStatsgo.Checked = False Then
            cboSTATSGO.Enabled = False
            cboSTATSGO.Text = ""
        Else
            cboSTATSGO.Enabled = True
        End If
    End Sub

 End Class
