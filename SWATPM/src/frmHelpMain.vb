' Help window that shows the bundled documentation PDF in the ASPDF_WD control, keeps that control
' sized to the form, and clears noclose once a close begins.
Imports System.ComponentModel
Namespace SWAT_PM
Friend Class frmHelpMain

    Inherits System.Windows.Forms.Form
    Public noclose As Boolean = True

    Private Sub frmHelpMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The fixed margins keep the viewer inside the form, e.g. an 800x600 form gives a 776x560
        ' viewer.
        Me.ASPDF_WD.Height = Me.Size.Height - 40
        Me.ASPDF_WD.Width = Me.Size.Width - 24
    End Sub

    Private Sub frmHelpMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' strSWATAppPath must end with a separator, since this relative path is appended directly.
        ASPDF_WD.src = mCommon.strSWATAppPath & "ArcSWATHelp\ArcSWAT_Documentation.pdf"

    End Sub

    Private Sub frmHelpMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        noclose = False
    End Sub
End Class
End Namespace
