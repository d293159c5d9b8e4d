Namespace SWAT_InputFileEdit
''' <summary>Edits the tillage operations (till) of the parameter database.</summary>
Public Class frmTillEdit
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("till", "tillrng", "TILLNM", True)
        Me.Text = "Edit Tillage Database"
    End Sub
End Class
End Namespace
