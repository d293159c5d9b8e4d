Namespace SWAT_InputFileEdit
''' <summary>Edits the pesticides (pest) of the parameter database.</summary>
Public Class frmPestEdit
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("pest", "pestrng", "PESTNAME", True)
        Me.Text = "Edit Pesticide Database"
    End Sub
End Class
End Namespace
