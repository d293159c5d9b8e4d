' Registers the ArcMap command that removes the files and folders of a SWAT project by opening the
' frmProjectDelete dialog. The class is exposed to COM with an explicit Guid and no generated
' class interface. Reg and Unreg add the class to the ArcMap commands category, and remove it,
' during COM registration. OnCreate stores the application hook, and OnClick passes it to a new
' dialog shown modally.
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Windows.Forms

<ComClass("1E915214-A619-4CF5-A072-E0CCCF932D58", "99A08507-560D-406B-883A-3D28D5456FA6", "8A8A24C6-CD2F-4900-9873-A5E136E682E5"), _
Guid("1E915214-A619-4CF5-A072-E0CCCF932D58"), _
ClassInterface(ClassInterfaceType.None), _
ProgId("SWAT_PM2.comProjectDelete")> _
Public Class comProjectDelete
    Implements ESRI.ArcGIS.SystemUI.ICommand
    Private m_pApp As ESRI.ArcGIS.Framework.IApplication
    'Bitmaps can have a width and height of 16 pixels.
    'They can have up to 256 colors.
    'They have BMP file format.
    'They must be linked as embedded resources with the build action set to "Embedded Resource".
    'The icon is specified in the format: <default namespace>.<bitmap filename>

    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ' Called during COM registration, for example by regasm. Listing the class in the
        ' MxCommands category lets ArcMap's Customize dialog offer the command.
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ' Undoes Reg on unregistration, so ArcMap no longer lists the command.
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub
    Public ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    Public ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Delete SWAT Project..."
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
            Return "Delete files and folders of an existing SWAT project"
        End Get
    End Property
    Public ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "Project_Delete"
        End Get
    End Property
    ''' <summary>
    ''' Always True. Unlike the copy command, the delete command does not check the shared
    ''' dictionary for an open project.
    ''' </summary>
    Public ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property
    Public Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' A fresh dialog is built on each press and kept in the shared frmProjectDeleteForm. init
        ' runs before ShowDialog, which blocks until the dialog closes.
        frmProjectDeleteForm = New frmProjectDelete
        frmProjectDeleteForm.init(m_pApp)
        frmProjectDeleteForm.ShowDialog()
    End Sub
    Public Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = CType(hook, ESRI.ArcGIS.Framework.IApplication)

    End Sub

End Class
