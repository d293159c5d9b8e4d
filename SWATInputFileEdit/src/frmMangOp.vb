Namespace SWAT_InputFileEdit
''' <summary>Edits the mgt2 records of the subbasin chosen in frmEditSubInput (Management Operation).</summary>
Public Class frmMangOp
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("mgt2", "mgt2rng", "", False)
        Me.Text = "Edit Management Operation"
        FilterSubInput(True)
    End Sub
End Class
End Namespace
