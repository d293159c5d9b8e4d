Namespace SWAT_InputFileEdit
''' <summary>Edits the user soils (usersoil) of the parameter database.</summary>
Public Class frmUsrSoilEdit
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("usersoil", "usersoilrng", "SNAM", True)
        Me.Text = "Edit User Soils Database"
    End Sub
End Class
End Namespace
