Namespace SWAT_InputFileEdit
''' <summary>Edits the sfb records of the subbasin chosen in frmEditSubInput (Sand Filter).</summary>
Public Class frmSFBEdit
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("sfb", "sfbrng", "", False)
        Me.Text = "Edit Sand Filter"
        FilterSubInput(False)
    End Sub
End Class
End Namespace
