Namespace SWAT_InputFileEdit
''' <summary>Lists the Manning's n values for overland flow (ovnrng of the parameter database).</summary>
Public Class frmLookUpOVN
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("ovnrng", "ovnrng", "", True)
        Me.Text = "Manning's n Lookup"
    End Sub
End Class
End Namespace
