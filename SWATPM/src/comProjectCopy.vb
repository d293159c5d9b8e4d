' Declares the Copy SWAT Project command for ArcGIS. It is enabled only while the shared
' dictionary gxdic contains the key mshPersist.ePST_txtOutGDB. A click opens a new frmProjectCopy
' modally with the application hook that OnCreate stored. Reg and Unreg add the class to, and
' remove it from, the ArcMap command category during COM registration.
Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Utility.CATIDs
Imports System.Runtime.InteropServices

Namespace SWAT_PM
<ComClass("F6CE3E32-718D-4AAF-8299-AC61E66BCD7A", "A277D533-0257-4B4E-A599-2A93B0933634", "65CB8E84-51AE-4EF6-A298-9EA5E9522805")> _
<ProgId("SWAT_PM.comProjectCopy")> _
   Public Class comProjectCopy
    Implements ESRI.ArcGIS.SystemUI.ICommand

    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub


    Public Sub New()
        MyBase.New()
    End Sub
    Private m_pApp As ESRI.ArcGIS.Framework.IApplication
    ''' <summary>
    ''' The ICommand_ prefix is only a name; each Implements clause binds the member to the
    ''' interface, so ArcGIS calls it under the interface member name.
    ''' </summary>
    Public ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property

    Public ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            ICommand_Caption = "Copy SWAT Project ..."
        End Get
    End Property

    Public ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            ICommand_Category = "SWAT Project Manager"
        End Get
    End Property

    Public ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property

    Public ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
        End Get
    End Property

    Public ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
        End Get
    End Property

    Public ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            ICommand_Message = "Copy/Save As an existing SWAT 2005 Project"
        End Get
    End Property

    Public ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            ICommand_Name = "Project_Copy"
        End Get
    End Property

    Public ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Evaluated on each read of Enabled, so the result follows the current contents of
            ' gxdic rather than a value fixed at creation.
            If gxdic.Exists(mshPersist.ePST_txtOutGDB) = True Then
                ICommand_Enabled = True
            Else
                ICommand_Enabled = False
            End If

        End Get
    End Property

    Public ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property

    Public Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick

        ' A new form replaces whatever frmProjectCopyForm held before, and ShowDialog keeps
        ' OnClick waiting until it closes.
        frmProjectCopyForm = New frmProjectCopy
        ' init gets m_pApp, which stays Nothing unless OnCreate ran first.
        frmProjectCopyForm.init(m_pApp)
        frmProjectCopyForm.ShowDialog()

    End Sub


    Public Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = hook


    End Sub

End Class
End Namespace
