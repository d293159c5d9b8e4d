<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout))
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblArcSWAT = New System.Windows.Forms.Label()
        Me.btnSEIWeb = New System.Windows.Forms.Button()
        Me.btnSSLWeb = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Process1 = New System.Diagnostics.Process()
        Me.SuspendLayout()
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(12, 145)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(304, 24)
        Me.Label6.TabIndex = 95
        Me.Label6.Text = "For the latest ArcSWAT updates, go to: "
        '
        'lblArcSWAT
        '
        Me.lblArcSWAT.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblArcSWAT.ForeColor = System.Drawing.SystemColors.Desktop
        Me.lblArcSWAT.Location = New System.Drawing.Point(312, 145)
        Me.lblArcSWAT.Name = "lblArcSWAT"
        Me.lblArcSWAT.Size = New System.Drawing.Size(294, 24)
        Me.lblArcSWAT.TabIndex = 94
        Me.lblArcSWAT.Text = "http://tool-updates.example/downloads/"
        '
        'btnSEIWeb
        '
        Me.btnSEIWeb.BackColor = System.Drawing.Color.White
        Me.btnSEIWeb.Image = CType(resources.GetObject("btnSEIWeb.Image"), System.Drawing.Image)
        Me.btnSEIWeb.Location = New System.Drawing.Point(199, 201)
        Me.btnSEIWeb.Name = "btnSEIWeb"
        Me.btnSEIWeb.Size = New System.Drawing.Size(216, 32)
        Me.btnSEIWeb.TabIndex = 93
        Me.btnSEIWeb.UseVisualStyleBackColor = False
        '
        'btnSSLWeb
        '
        Me.btnSSLWeb.BackColor = System.Drawing.Color.White
        Me.btnSSLWeb.Image = CType(resources.GetObject("btnSSLWeb.Image"), System.Drawing.Image)
        Me.btnSSLWeb.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnSSLWeb.Location = New System.Drawing.Point(422, 177)
        Me.btnSSLWeb.Name = "btnSSLWeb"
        Me.btnSSLWeb.Size = New System.Drawing.Size(216, 56)
        Me.btnSSLWeb.TabIndex = 92
        Me.btnSSLWeb.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 185)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(157, 48)
        Me.Label4.TabIndex = 91
        Me.Label4.Text = "This version of ArcSWAT was built for ArcMap 10.7.1, Build 11595."
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 97)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(626, 40)
        Me.Label3.TabIndex = 90
        Me.Label3.Text = "Support for its development was provided by the Tailspin Foundation. For furth" & _
    "er information please contact Alex at alex@contact.example."
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(626, 56)
        Me.Label2.TabIndex = 89
        Me.Label2.Text = "ArcSWAT was developed by Contoso Modeling, Inc. in collaboration with Fabrikam " & _
    "University Geoinformatics Laboratory and Northwind Field Station."
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(510, 24)
        Me.Label1.TabIndex = 88
        Me.Label1.Text = "ArcSWAT Version 2012.10_7.26  released 8/10/23"
        '
        'Process1
        '
        Me.Process1.StartInfo.Domain = ""
        Me.Process1.StartInfo.LoadUserProfile = False
        Me.Process1.StartInfo.Password = Nothing
        Me.Process1.StartInfo.StandardErrorEncoding = Nothing
        Me.Process1.StartInfo.StandardOutputEncoding = Nothing
        Me.Process1.StartInfo.UserName = ""
        Me.Process1.SynchronizingObject = Me
        '
        'frmAbout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(674, 257)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lblArcSWAT)
        Me.Controls.Add(Me.btnSEIWeb)
        Me.Controls.Add(Me.btnSSLWeb)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmAbout"
        Me.Text = "About ArcSWAT"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblArcSWAT As System.Windows.Forms.Label
    Friend WithEvents btnSEIWeb As System.Windows.Forms.Button
    Friend WithEvents btnSSLWeb As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Process1 As System.Diagnostics.Process
End Class
