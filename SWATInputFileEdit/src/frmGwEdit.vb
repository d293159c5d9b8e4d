Namespace SWAT_InputFileEdit
''' <summary>Edits the gw records of the subbasin chosen in frmEditSubInput (Groundwater (.gw)).</summary>
Public Class frmGwEdit
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("gw", "gwrng", "", False)
        Me.Text = "Edit Groundwater (.gw)"
        FilterSubInput(True)
    End Sub
End Class
End Namespace
