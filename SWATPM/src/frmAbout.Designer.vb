Namespace SWAT_PM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAbout))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnSSLWeb = New System.Windows.Forms.Button()
        Me.btnSEIWeb = New System.Windows.Forms.Button()
        Me.lblArcSWAT = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(384, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "ArcSWAT Version 1.0.7 Released 2/29/08."
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(576, 56)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "ArcSWAT was developed by Fabrikam Consulting, Inc. in collaboration with Northwind " & _
            "University Geo Lab and Tailspin Field Institute."
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(8, 96)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(576, 40)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Support for its development was provided by the Northwind Farm Foundation. For fur" & _
            "ther information please contact Alex at alex.support@northwind.example."
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(180, 30)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'ImageList2
        '
        Me.ImageList2.ImageSize = New System.Drawing.Size(180, 54)
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 184)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 48)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "This version of ArcSWAT was built for ArcMap 9.1, Build 766."
        '
        'btnSSLWeb
        '
        Me.btnSSLWeb.BackColor = System.Drawing.Color.White
        Me.btnSSLWeb.Image = CType(resources.GetObject("btnSSLWeb.Image"), System.Drawing.Image)
        Me.btnSSLWeb.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnSSLWeb.Location = New System.Drawing.Point(368, 176)
        Me.btnSSLWeb.Name = "btnSSLWeb"
        Me.btnSSLWeb.Size = New System.Drawing.Size(216, 56)
        Me.btnSSLWeb.TabIndex = 84
        '
        'btnSEIWeb
        '
        Me.btnSEIWeb.BackColor = System.Drawing.Color.White
        Me.btnSEIWeb.Image = CType(resources.GetObject("btnSEIWeb.Image"), System.Drawing.Image)
        Me.btnSEIWeb.Location = New System.Drawing.Point(144, 200)
        Me.btnSEIWeb.Name = "btnSEIWeb"
        Me.btnSEIWeb.Size = New System.Drawing.Size(216, 32)
        Me.btnSEIWeb.TabIndex = 85
        '
        'lblArcSWAT
        '
        Me.lblArcSWAT.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblArcSWAT.ForeColor = System.Drawing.SystemColors.Desktop
        Me.lblArcSWAT.Location = New System.Drawing.Point(296, 144)
        Me.lblArcSWAT.Name = "lblArcSWAT"
        Me.lblArcSWAT.Size = New System.Drawing.Size(288, 24)
        Me.lblArcSWAT.TabIndex = 86
        Me.lblArcSWAT.Text = "www.tailspin.example/swat/arcswat.html"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(8, 144)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(288, 24)
        Me.Label6.TabIndex = 87
        Me.Label6.Text = "For the latest ArcSWAT updates, go to: "
        '
        'frmAbout
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(591, 241)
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
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnSSLWeb As System.Windows.Forms.Button
    Friend WithEvents btnSEIWeb As System.Windows.Forms.Button
    Friend WithEvents lblArcSWAT As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
End Class
End Namespace
