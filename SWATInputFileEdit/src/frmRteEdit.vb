Namespace SWAT_InputFileEdit
''' <summary>Edits the rte records of the subbasin chosen in frmEditSubInput (Main Channel (.rte)).</summary>
Public Class frmRteEdit
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("rte", "rterng", "", False)
        Me.Text = "Edit Main Channel (.rte)"
        FilterSubInput(False)
    End Sub
End Class
End Namespace
