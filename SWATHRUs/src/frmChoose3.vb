' Lets the user pick a soil name from the SNAM column of the usersoil table in the SWAT
' geodatabase and writes it into the frmLuSoils grid cell at iCellRow2, iCellCol2. On load, a
' cursor over every row fills the list. If the table has no rows, the form hides and asks for a
' name in an input box instead. OK copies the selection into the cell and closes the form, and
' Cancel just closes it.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesGDB
Imports OleDb

Public Class frmChoose3

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private Sub cmdCancel5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel5.Click
        On Error GoTo errHand
        Me.Hide()
        Close()

        Exit Sub

errHand:
        MsgBox(Err.Description)
    End Sub

    Private Sub cmdOK7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK7.Click
        On Error GoTo errHand

        Dim i As Integer
        For i = 0 To lstItems2.SelectedItems.Count - 1
            ' Each selected item overwrites the same cell, so with several selections only the
            ' last one remains.
            frmLuSoils.FlexGridSoils.TextMatrix(iCellRow2, iCellCol2) = CStr(lstItems2.SelectedItems(i))
        Next i
        frmLuSoils.Refresh()
        Me.Hide()
        Close()
        Exit Sub
errHand:
        MsgBox(Err.Description)
    End Sub

    Private Sub frmChoose3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        On Error GoTo errHand
        Dim usWorkspace As IWorkspace
        usWorkspace = openAccessWorkspace(m_wsnSwatGDB)
        Dim usFWorkspace As IFeatureWorkspace
        usFWorkspace = usWorkspace
        Dim pRow As IRow
        Dim pCursor As ICursor
        Dim usTable As ITable
        lstItems2.Items.Clear()
        usTable = usFWorkspace.OpenTable("usersoil")
        Dim usIndex As Integer
        usIndex = usTable.FindField("SNAM")
        Dim iCnt As Integer
        iCnt = usTable.RowCount(Nothing)
        ' With no rows in the table, a typed name of up to 30 characters goes straight into the
        ' grid cell; a longer name shows an error and leaves the cell unchanged.
        If iCnt = 0 Then
            Me.Hide()
            Dim uname As String
            uname = InputBox("Input soil name (maximum 30 characters)", "Define Name string")
            If Len(uname) > 30 Then
                MsgBox("Wrong format!", MsgBoxStyle.Critical, "ERROR")
                Exit Sub
            Else
                frmLuSoils.FlexGridSoils.TextMatrix(iCellRow2, iCellCol2) = uname
            End If
        End If
        pCursor = usTable.Search(Nothing, False)
        pRow = pCursor.NextRow
        Do Until pRow Is Nothing
            lstItems2.Items.Add(pRow.Value(usIndex))
            pRow = pCursor.NextRow
        Loop
        ' Releasing the cursor here frees the COM object now rather than at garbage collection.
        If System.Runtime.InteropServices.Marshal.IsComObject(pCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pCursor)
        Exit Sub
errHand:
        If Not pCursor Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(pCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pCursor)
        MsgBox(Err.Description)
    End Sub

End Class
