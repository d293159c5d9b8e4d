Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs

<ComClass("9F1968B9-8CEA-43D6-9ABF-8C836F465901", "4EFFB6FF-F561-431C-AD76-3888024D8775", "F5B3B090-71E4-4CBD-BB64-397F52A33729"), _
ProgId("SWAT_PM2.comMxdOpen")> _
Partial Public Class cmdMxdOpen
    Implements ESRI.ArcGIS.SystemUI.ICommand
    ''' <summary>
    ''' Set in OnCreate. It stays Nothing until the host creates the command.
    ''' </summary>
    Private m_pApp As ESRI.ArcGIS.Framework.IApplication
    'Bitmaps can have a width and height of 16 pixels.
    'They can have up to 256 colors.
    'They have BMP file format.
    'They must be linked as embedded resources with the build action set to "Embedded Resource".
    'The icon is specified in the format: <default namespace>.<bitmap filename>

    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ' Registration puts this class in the ArcMap commands category.
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ' Removes the category entry on unregistration.
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub
    ''' <summary>
    ''' An empty getter returns 0, so no image is supplied.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Open SWAT Map Document ..."
        End Get
    End Property
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "SWAT Project Manager"
        End Get
    End Property
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get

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
            Return "Open an existing ArcSWAT Map Doc"
        End Get
    End Property
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            ' This is the programmatic name, distinct from the Caption shown to users.
            Return "MapDocument_Open"
        End Get
    End Property
    ''' <summary>
    ''' Always enabled, whether or not a project is loaded.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property
    ''' <summary>
    ''' CType throws if the hook does not implement IApplication.
    ''' </summary>
    ''' <summary>
    ''' Browses for a map document and opens it; opening runs the Extension's Load, which restores
    ''' the project the document belongs to.
    ''' </summary>
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        Dim sMapDoc As String = GetFileToOpen(GetLastBrowseLocation(), "ArcMap Document (*.mxd)" & Chr(0) & "*.mxd" & Chr(0))
        If sMapDoc <> "" Then m_pApp.OpenDocument(sMapDoc)
    End Sub
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = CType(hook, ESRI.ArcGIS.Framework.IApplication)
    End Sub
End Class
