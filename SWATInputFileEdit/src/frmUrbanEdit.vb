Namespace SWAT_InputFileEdit
''' <summary>Edits the urban land uses (urban) of the parameter database.</summary>
Public Class frmUrbanEdit
    Inherits frmRecordEdit
    ' Curve numbers of hydrologic soil groups A-D; frmLookUpSCS fills them.
    Public txtCN2A, txtCN2B, txtCN2C, txtCN2D As TextBox

    Public Sub New()
        MyBase.New("urban", "urbanrng", "URBNAME", True)
        AddHelper("SCS CN Lookup", Function()
                                       ' frmLookUpSCS reads mgtscs of the parameter database on cnSwatInput.
                                       SWAT_InputFileGen.Module1.cnSwatInput = cnEdit
                                       frmLookUpSCSForm = New frmLookUpSCS
                                       Return frmLookUpSCSForm
                                   End Function)
        Me.Text = "Edit Urban Database"
    End Sub

    Private Sub frmUrbanEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        txtCN2A = dictFields("CN2A") : txtCN2B = dictFields("CN2B") : txtCN2C = dictFields("CN2C") : txtCN2D = dictFields("CN2D")
    End Sub

    Private Sub frmUrbanEdit_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        frmUrbanEditForm = Nothing
    End Sub
End Class
End Namespace
