Namespace SWAT_InputFileEdit
''' <summary>Edits the ops records of the subbasin chosen in frmEditSubInput (Add Operation).</summary>
Public Class frmAddOps
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("ops", "opsrng", "", False)
        Me.Text = "Edit Add Operation"
        FilterSubInput(True)
    End Sub
End Class
End Namespace
