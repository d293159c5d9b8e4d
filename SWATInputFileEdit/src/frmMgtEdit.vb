Namespace SWAT_InputFileEdit
''' <summary>Edits the mgt1 records of the subbasin chosen in frmEditSubInput (Management (.mgt)).</summary>
Public Class frmMgtEdit
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("mgt1", "mgt1rng", "", False)
        Me.Text = "Edit Management (.mgt)"
        FilterSubInput(True)
        AddHelper("Operation Schedule", Function()
                                 frmOpSchedulesForm = New frmOpSchedules
                                 Return frmOpSchedulesForm
                             End Function)
    End Sub
End Class
End Namespace
