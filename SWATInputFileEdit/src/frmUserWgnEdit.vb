Namespace SWAT_InputFileEdit
''' <summary>Edits the user weather generator stations (userwgn) of the parameter database.</summary>
Public Class frmUserWgnEdit
    Inherits frmRecordEdit

    Public Sub New()
        MyBase.New("userwgn", "userwgnrng", "STATION", True)
        Me.Text = "Edit User Weather Stations Database"
    End Sub
End Class
End Namespace
