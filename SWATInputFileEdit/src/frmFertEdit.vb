Namespace SWAT_InputFileEdit
''' <summary>Edits the fertilizers (fert) of the parameter database.</summary>
Public Class frmFertEdit
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("fert", "fertrng", "FERTNM", True)
        Me.Text = "Edit Fertilizer Database"
    End Sub
End Class
End Namespace
