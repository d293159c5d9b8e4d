Imports AxAcroPDFLib

Namespace SWAT_PM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHelpMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ASPDF_WD As AxAcroPDFLib.AxAcroPDF

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmHelpMain))
        Me.ASPDF_WD = New AxAcroPDFLib.AxAcroPDF()
        CType(Me.ASPDF_WD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ASPDF_WD
        '
        Me.ASPDF_WD.Enabled = True
        Me.ASPDF_WD.Location = New System.Drawing.Point(8, 8)
        Me.ASPDF_WD.Name = "ASPDF_WD"
        Me.ASPDF_WD.OcxState = CType(resources.GetObject("ASPDF_WD.OcxState"), System.Windows.Forms.AxHost.State)
        Me.ASPDF_WD.Size = New System.Drawing.Size(688, 544)
        Me.ASPDF_WD.TabIndex = 0
        '
        'frmHelpMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(704, 557)
        Me.Controls.Add(Me.ASPDF_WD)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "frmHelpMain"
        Me.Text = "ArcSWAT Help"
        CType(Me.ASPDF_WD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
