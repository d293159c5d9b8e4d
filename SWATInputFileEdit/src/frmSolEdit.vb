Namespace SWAT_InputFileEdit
''' <summary>Edits the sol records of the subbasin chosen in frmEditSubInput (Soils (.sol)).</summary>
Public Class frmSolEdit
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("sol", "solrng", "", False)
        Me.Text = "Edit Soils (.sol)"
        FilterSubInput(True)
    End Sub
End Class
End Namespace
