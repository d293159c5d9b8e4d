Namespace SWAT_InputFileEdit
''' <summary>Edits the septic water quality (septwq) of the parameter database.</summary>
Public Class frmSeptWqEdit
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("septwq", "septwqrng", "SPTNAME", True)
        Me.Text = "Edit Septic WQ Database"
    End Sub
End Class
End Namespace
