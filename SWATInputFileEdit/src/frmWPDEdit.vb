Namespace SWAT_InputFileEdit
''' <summary>Edits the wpd records of the subbasin chosen in frmEditSubInput (Wet Pond).</summary>
Public Class frmWPDEdit
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("wpd", "wpdrng", "", False)
        Me.Text = "Edit Wet Pond"
        FilterSubInput(False)
    End Sub
End Class
End Namespace
