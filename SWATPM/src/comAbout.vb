' Declares the About ArcGIS ArcSWAT command. OnCreate keeps the application hook, and each click
' builds a fresh frmAbout, passes it that hook through init and shows it modally. The class has no
' COM registration functions of its own, so it does no category registration.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports System.Runtime.InteropServices

Namespace SWAT_PM
<ComClass("16E8F878-FAF5-4E4C-9744-2A31352E52BD", "0F4A7248-E572-47AE-8317-157B9E76968E", "403285CF-68E7-4237-919E-4E42A4A2B21F")> _
<ProgId("SWAT_PM.comAbout")> _
   Public Class comAbout
    Implements ESRI.ArcGIS.SystemUI.ICommand

    Public Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Caption = "About ArcGIS ArcSWAT ..."
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Category = "SWAT Project Manager"
        End Get
    End Property

    ''' <summary>
    ''' Checked, HelpContextID, HelpFile, Message and Tooltip have empty getters and return False, 0
    ''' or Nothing.
    ''' </summary>
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property

    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            Enabled = True
        End Get
    End Property

    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
        End Get
    End Property

    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Name = "About ArcGIS ArcSWAT"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        'Add ArcSWAT About Form
        frmAboutForm = New frmAbout
        ' OnCreate must have run before a click, since init receives m_pApp and it is Nothing
        ' until then.
        frmAboutForm.init(m_pApp)
        ' ShowDialog blocks until the user closes the form, so OnClick returns only after that.
        frmAboutForm.ShowDialog()
    End Sub

    Dim m_pApp As ESRI.ArcGIS.Framework.IApplication
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' Option Strict Off lets the Object hook convert to IApplication at run time.
        m_pApp = hook
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property
End Class
End Namespace
