Namespace SWAT_InputFileEdit
''' <summary>Edits the swq records of the subbasin chosen in frmEditSubInput (Stream Water Quality (.swq)).</summary>
Public Class frmSwqEdit
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("swq", "swqrng", "", False)
        Me.Text = "Edit Stream Water Quality (.swq)"
        FilterSubInput(False)
    End Sub
End Class
End Namespace
