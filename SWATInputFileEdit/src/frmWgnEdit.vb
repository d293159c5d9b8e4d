Namespace SWAT_InputFileEdit
''' <summary>Edits the wgn records of the subbasin chosen in frmEditSubInput (Weather Generator (.wgn)).</summary>
Public Class frmWgnEdit
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("wgn", "wgnrng", "", False)
        Me.Text = "Edit Weather Generator (.wgn)"
        FilterSubInput(False)
    End Sub
End Class
End Namespace
