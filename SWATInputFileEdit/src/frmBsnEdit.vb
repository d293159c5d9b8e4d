Namespace SWAT_InputFileEdit
''' <summary>Edits the watershed's one bsn record of the project database (General Watershed Parameters (.bsn)).</summary>
Public Class frmBsnEdit
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("bsn", "bsnrng", "", False)
        Me.Text = "Edit General Watershed Parameters (.bsn)"
    End Sub
End Class
End Namespace
