Namespace SWAT_InputFileEdit
''' <summary>Add Operation: a new operation (ops record) of the HRU chosen in frmEditSubInput, its
''' keys from the HRU's hru record and the range table's Default elsewhere; Save adds it.</summary>
Public Class frmAddOps
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("ops", "opsrng", "", False)
        Me.Text = "Add Operation"
        FilterSubInput(True)
    End Sub

    Private Sub frmAddOps_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim drHru As DataRow = FilteredTable("hru").Rows(0)
        Dim dr As DataRow = tbRecords.NewRow
        For Each dc As DataColumn In tbRecords.Columns
            If drHru.Table.Columns.Contains(dc.ColumnName) Then
                dr(dc) = drHru(dc.ColumnName)
            ElseIf Not RangeRow(dc.ColumnName) Is Nothing Then
                dr(dc) = RangeRow(dc.ColumnName)("Default")
            End If
        Next
        tbRecords.Rows.Clear()
        tbRecords.Rows.Add(dr)
        FillRecordList()
        LockFields(False)
    End Sub

    Protected Overrides Sub AfterSave()
        MyBase.AfterSave()
        Me.Close()
    End Sub
End Class
End Namespace
