' Shows the help document found under strSWATAppPath in ASPDF_WD, kept to the form's size on each
' resize; noclose stays True until the form starts closing.
Partial Friend Class frmHelpMain

    Public noclose As Boolean = True

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub frmHelpMain_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ' Size is the form's outer size, so these margins keep ASPDF_WD inside its border and
        ' title bar.
        ASPDF_WD.Height = Me.Size.Height - 40
        ASPDF_WD.Width = Me.Size.Width - 24
    End Sub

    Private Sub frmHelpMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ASPDF_WD.src = SWAT_InputFileEdit.strSWATAppPath & "ArcSWATHelp\ArcSWAT_Documentation_2012.pdf"
    End Sub

    Private Sub frmHelpMain_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        noclose = False
    End Sub

End Class
