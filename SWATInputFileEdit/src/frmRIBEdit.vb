Namespace SWAT_InputFileEdit
''' <summary>Edits the rib records of the subbasin chosen in frmEditSubInput (Retention-Irrigation Basin).</summary>
Public Class frmRIBEdit
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("rib", "ribrng", "", False)
        Me.Text = "Edit Retention-Irrigation Basin"
        FilterSubInput(False)
    End Sub
End Class
End Namespace
