Namespace SWAT_InputFileEdit
''' <summary>Edits the reservoir (res) of the subbasin chosen in frmSelRes (valCurrRes).</summary>
Public Class frmResEdit
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("res", "resrng", "SUBBASIN", False)
        Me.Text = "Edit Reservoir Parameters"
        m_Filter("SUBBASIN") = valCurrRes
    End Sub
End Class
End Namespace
