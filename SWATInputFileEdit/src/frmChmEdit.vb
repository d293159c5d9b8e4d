Namespace SWAT_InputFileEdit
''' <summary>Edits the chm records of the subbasin chosen in frmEditSubInput (Soil Chemical (.chm)).</summary>
Public Class frmChmEdit
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("chm", "chmrng", "", False)
        Me.Text = "Edit Soil Chemical (.chm)"
        FilterSubInput(True)
        AddHelper("Add Pesticide", Function()
                                 frmAddPstForm = New frmAddPst(dictFields)
                                 Return frmAddPstForm
                             End Function)
    End Sub
End Class
End Namespace
