''' <summary>
''' Shows the ArcSWAT PDF documentation from the application path in the ASPDF_WD viewer and resizes
''' the viewer to stay 24 pixels narrower and 40 shorter than the form. noclose is cleared once the
''' form closes.
''' </summary>
Friend Class frmHelpMain

    Public noclose As Boolean = True

    Private Sub frmHelpMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ASPDF_WD.Height = Me.Size.Height - 40
        ASPDF_WD.Width = Me.Size.Width - 24
    End Sub

    Private Sub frmHelpMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ASPDF_WD.src = strSWATAppPath & "ArcSWATHelp\ArcSWAT_Documentation_2012.pdf"
    End Sub

    Private Sub frmHelpMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        noclose = False
    End Sub
End Class
