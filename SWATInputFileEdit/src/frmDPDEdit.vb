Namespace SWAT_InputFileEdit
''' <summary>Edits the dpd records of the subbasin chosen in frmEditSubInput (Detention Pond).</summary>
Public Class frmDPDEdit
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("dpd", "dpdrng", "", False)
        Me.Text = "Edit Detention Pond"
        FilterSubInput(False)
    End Sub
End Class
End Namespace
