' Provides the ArcMap command that copies an existing SWAT project through the frmProjectCopy
' dialog. Reg and Unreg add the class to the ArcMap commands component category, and remove it,
' when the assembly is registered or unregistered for COM. ArcMap finds the command through that
' category. Enabled is worked out from the shared gxdic dictionary, so the command is available
' only while an entry under mshPersist.ePST_txtOutGDB exists. OnClick then passes the stored
' application reference to the dialog.
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Windows.Forms

<ComClass("F6CE3E32-718D-4AAF-8299-AC61E66BCD7A", "A277D533-0257-4B4E-A599-2A93B0933634", "65CB8E84-51AE-4EF6-A298-9EA5E9522805"), _
ProgId("SWAT_PM2.comProjectCopy")> _
Public Class comProjectCopy
    Implements ESRI.ArcGIS.SystemUI.ICommand
    Private m_pApp As ESRI.ArcGIS.Framework.IApplication
    'Bitmaps can have a width and height of 16 pixels.
    'They can have up to 256 colors.
    'They have BMP file format.
    'They must be linked as embedded resources with the build action set to "Embedded Resource".
    'The icon is specified in the format: <default namespace>.<bitmap filename>

    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ' regKey is this class's registry key, supplied during COM registration; listing it under
        ' MxCommands lets ArcMap's Customize dialog offer the command.
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ' Reverses Reg, so ArcMap stops listing the command after unregistration.
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub
    Public ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    Public ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Copy SWAT Project ..."
        End Get
    End Property
    Public ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "SWAT Project Manager"
        End Get
    End Property
    ''' <summary>
    ''' A Get block with no Return yields the default value: False, 0 or Nothing.
    ''' </summary>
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
            Return "Copy/Save As an existing SWAT 2005 Project"
        End Get
    End Property
    Public ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "Project_Copy"
        End Get
    End Property
    Public ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' ArcMap polls Enabled to refresh its interface, so the result follows the
            ' dictionary's current contents. With no entry for this key, the menu item is greyed
            ' out.
            If gxdic.Exists(mshPersist.ePST_txtOutGDB) Then
                Return True
            Else
                Return False
            End If

        End Get
    End Property

    Public ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property
    Public Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' A new dialog is created on each press and stored in the shared frmProjectCopyForm. init
        ' gives it the application before ShowDialog blocks until the user closes it.
        frmProjectCopyForm = New frmProjectCopy
        frmProjectCopyForm.init(m_pApp)
        frmProjectCopyForm.ShowDialog()
    End Sub
    Public Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = CType(hook, ESRI.ArcGIS.Framework.IApplication)
    End Sub

End Class
