Namespace SWAT_InputFileEdit
''' <summary>Edits the hru records of the subbasin chosen in frmEditSubInput (HRU (.hru)).</summary>
Public Class frmHruEdit
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("hru", "hrurng", "", False)
        Me.Text = "Edit HRU (.hru)"
        FilterSubInput(True)
    End Sub
End Class
End Namespace
