Namespace SWAT_InputFileEdit
''' <summary>Edits the sub records of the subbasin chosen in frmEditSubInput (Subbasin (.sub)).</summary>
Public Class frmSubEdit
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("sub", "subrng", "", False)
        Me.Text = "Edit Subbasin (.sub)"
        FilterSubInput(False)
        AddHelper("Snow", Function()
                                 frmSnowEditForm = New frmSnowEdit
                                 ' Snow saves into the shown record, which is read again.
                                 AddHandler frmSnowEditForm.FormClosed, Sub() ReloadRecords()
                                 Return frmSnowEditForm
                             End Function)
    End Sub
End Class
End Namespace
