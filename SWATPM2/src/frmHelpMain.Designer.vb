Partial Friend Class frmHelpMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents ASPDF_WD As AxAcroPDFLib.AxAcroPDF
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmHelpMain))
        Me.ASPDF_WD = New AxAcroPDFLib.AxAcroPDF()
        CType(Me.ASPDF_WD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ASPDF_WD
        '
        Me.ASPDF_WD.Enabled = True
        Me.ASPDF_WD.Location = New System.Drawing.Point(10, 9)
        Me.ASPDF_WD.Name = "ASPDF_WD"
        Me.ASPDF_WD.OcxState = CType(resources.GetObject("ASPDF_WD.OcxState"), System.Windows.Forms.AxHost.State)
        Me.ASPDF_WD.Size = New System.Drawing.Size(1032, 785)
        Me.ASPDF_WD.TabIndex = 0
        '
        'frmHelpMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(844, 642)
        Me.Controls.Add(Me.ASPDF_WD)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "frmHelpMain"
        Me.Text = "ArcSWAT Help"
        CType(Me.ASPDF_WD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
