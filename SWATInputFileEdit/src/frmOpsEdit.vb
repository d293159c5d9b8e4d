Namespace SWAT_InputFileEdit
''' <summary>Edits the ops records of the subbasin chosen in frmEditSubInput (Operations (.ops)).</summary>
Public Class frmOpsEdit
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("ops", "opsrng", "", False)
        Me.Text = "Edit Operations (.ops)"
        FilterSubInput(True)
        AddHelper("Add Operation", Function()
                                 frmAddOpsForm = New frmAddOps
                                 ' The operation added is shown here, to be edited.
                                 AddHandler frmAddOpsForm.FormClosed, Sub() ReloadRecords()
                                 Return frmAddOpsForm
                             End Function)
    End Sub
End Class
End Namespace
