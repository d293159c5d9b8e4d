Namespace SWAT_InputFileEdit
''' <summary>Edits the pnd records of the subbasin chosen in frmEditSubInput (Pond (.pnd)).</summary>
Public Class frmPndEdit
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("pnd", "pndrng", "", False)
        Me.Text = "Edit Pond (.pnd)"
        FilterSubInput(False)
    End Sub
End Class
End Namespace
