''' <summary>
''' Plain progress window; the code only declares variables of this type.
''' </summary>
Friend Class frmCalcProgress2
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
End Class
