Namespace SWAT_InputFileEdit
''' <summary>Edits the watershed's one wwq record of the project database (Watershed Water Quality Parameters (.wwq)).</summary>
Public Class frmWwqEdit
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("wwq", "wwqrng", "", False)
        Me.Text = "Edit Watershed Water Quality Parameters (.wwq)"
    End Sub
End Class
End Namespace
