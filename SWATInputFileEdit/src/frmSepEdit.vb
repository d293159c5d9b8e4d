Namespace SWAT_InputFileEdit
''' <summary>Edits the sep records of the subbasin chosen in frmEditSubInput (Septic (.sep)).</summary>
Public Class frmSepEdit
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("sep", "seprng", "", False)
        Me.Text = "Edit Septic (.sep)"
        FilterSubInput(True)
    End Sub
End Class
End Namespace
