' Lists the rows of the table chosen in frmChoose1 and writes the picked code into the land-use
' grid on frmLuSoils. On load it sorts pSWTable by sSortField and shows each row as description,
' '-->', code, using the shared lDescrip and lCode indexes. OK keeps the text after the '>' of
' each selected entry and writes it into the grid cell at iCellRow, iCellCol.
Imports ESRI.ArcGIS.Geodatabase

Public Class frmChoose1_a

    Private Sub cmdCancel3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel3.Click
        On Error GoTo ErrorHandler

        Me.Hide()

        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub

    Private Sub cmdOK3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK3.Click
        On Error GoTo ErrorHandler

        Dim StrOut As String
        Dim i As Integer
        Dim item_count As Integer

        item_count = lstItems.Items.Count

        ' Every selected item writes to the same grid cell, so when several are selected the last
        ' one processed wins.
        For i = 0 To lstItems.SelectedItems.Count - 1
            Dim item_text As String
            Dim txtln As Integer
            Dim j As Integer

            item_text = CStr(lstItems.SelectedItems(i))
            txtln = Len(item_text)

            ' Example: 'Corn-->CORN' has length 11 and its '>' is at j = 7, so Right keeps the
            ' last 4 characters, 'CORN'. The loop does not stop at the first '>', so the text
            ' after the last '>' is what remains in the cell.
            For j = 1 To txtln
                If (Mid(item_text, j, 1) = ">") Then
                    StrOut = Microsoft.VisualBasic.Right(item_text, txtln - j)

                    frmLuSoils.FlexGridLU.set_TextMatrix(iCellRow, iCellCol, StrOut)

                End If
            Next

        Next

        Me.Hide()
        Me.Close()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub

    Private Sub frmChoose1_a_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrorHandler
        Dim pCursor As ICursor
        Dim pRow As IRow
        Dim pTableSort As ITableSort
        Dim sTempstr As String

        lstItems.Items.Clear()

        If pStTable Is Nothing Then
        End If
        pTableSort = pSortedTable(pSWTable, sSortField, True, False, Nothing)
        pCursor = pTableSort.Rows
        pRow = pCursor.NextRow
        Do Until pRow Is Nothing
            sTempstr = pRow.Value(lDescrip) & "-->" & pRow.Value(lCode)
            lstItems.Items.Add(sTempstr)
            pRow = pCursor.NextRow
        Loop
        ' Releases the cursor's COM object now instead of waiting for garbage collection; the
        ' error path does the same.
        If System.Runtime.InteropServices.Marshal.IsComObject(pCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pCursor)
        Exit Sub
ErrorHandler:
        If Not pCursor Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(pCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pCursor)
        MsgBox(Err.Description)
    End Sub


End Class
