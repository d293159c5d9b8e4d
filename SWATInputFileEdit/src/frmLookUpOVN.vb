Namespace SWAT_InputFileEdit
''' <summary>Lists the Manning's n values for overland flow (ovnrng of the parameter database) by
''' surface condition; OK puts the shown n into the OV_N field of the editor that opened it.</summary>
Public Class frmLookUpOVN
    Inherits frmRecordEdit

    Public Sub New(ByVal txtOVN As TextBox)
        MyBase.New("ovnrng", "ovnrng", "SURFACE", True)
        Me.Text = "Manning's n Lookup"
        AsLookup(Sub(dr) txtOVN.Text = dr("N").ToString)
    End Sub
End Class
End Namespace
