Namespace SWAT_InputFileEdit
''' <summary>Edits the mgt2 records of the subbasin chosen in frmEditSubInput (Operation Schedule).</summary>
Public Class frmOpSchedules
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("mgt2", "mgt2rng", "", False)
        Me.Text = "Edit Operation Schedule"
        FilterSubInput(True)
        AddHelper("Management Operation", Function()
                                 frmMangOpForm = New frmMangOp
                                 Return frmMangOpForm
                             End Function)
    End Sub
End Class
End Namespace
