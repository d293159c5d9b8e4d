Namespace SWAT_InputFileEdit
''' <summary>Edits the snow variables of the sub record of the subbasin chosen in frmEditSubInput (Snow).</summary>
Public Class frmSnowEdit
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("sub", "subrng", "", False)
        Me.Text = "Edit Snow"
        FilterSubInput(False)
    End Sub
End Class
End Namespace
