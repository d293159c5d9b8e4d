Namespace SWAT_InputFileEdit
''' <summary>Edits the chm records of the subbasin chosen in frmEditSubInput (Add Pesticide).</summary>
Public Class frmAddPst
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("chm", "chmrng", "", False)
        Me.Text = "Edit Add Pesticide"
        FilterSubInput(True)
    End Sub
End Class
End Namespace
