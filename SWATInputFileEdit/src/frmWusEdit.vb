Namespace SWAT_InputFileEdit
''' <summary>Edits the wus records of the subbasin chosen in frmEditSubInput (Water Use (.wus)).</summary>
Public Class frmWusEdit
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("wus", "wusrng", "", False)
        Me.Text = "Edit Water Use (.wus)"
        FilterSubInput(False)
    End Sub
End Class
End Namespace
