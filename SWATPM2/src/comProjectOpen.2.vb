' Declares the ArcMap command for opening an existing ArcSWAT project geodatabase. Reg and Unreg
' add the class to the ArcMap commands category, and remove it, when the assembly is registered or
' unregistered for COM. OnCreate stores the application hook in m_pApp, a field of this partial
' class. Of the text properties, only Caption, Category, Message, Name and Tooltip return values.
' Bitmap, Checked, HelpContextID and HelpFile return their type defaults because their Get blocks
' have no Return.
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geometry


<ComClass("FFF0712E-F179-44B2-8E7F-DAC211C57DAE", "BAE8F76B-008C-4918-802E-A7766833E7F9", "6BFE3867-FE65-49E2-BA02-59B00A5D29B8"), _
Guid("FFF0712E-F179-44B2-8E7F-DAC211C57DAE"), _
ClassInterface(ClassInterfaceType.None), _
ProgId("SWAT_PM2.comProjectOpen")> _
Partial Public Class comProjectOpen
    Implements ESRI.ArcGIS.SystemUI.ICommand
    'Bitmaps can have a width and height of 16 pixels.
    'They can have up to 256 colors.
    'They have BMP file format.
    'They must be linked as embedded resources with the build action set to "Embedded Resource".
    'The icon is specified in the format: <default namespace>.<bitmap filename>

    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ' Runs during COM registration; this category entry is what makes ArcMap list the command
        ' in its Customize dialog.
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ' Runs during COM unregistration and removes the category entry that Reg made.
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub
    Public ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    Public ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Open SWAT Geodatabase ..."
        End Get
    End Property
    Public ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "SWAT Project Manager"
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
            Return "Open\Edit an existing ArcSWAT Project"
        End Get
    End Property
    Public ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "Project_Open"
        End Get
    End Property
    ''' <summary>
    ''' Always True, so the command is available whether or not a project is open.
    ''' </summary>
    Public ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' This text appears when the pointer rests over the command's button.
    ''' </summary>
    Public ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Return "Browse to an existing SWAT project and open it"
        End Get
    End Property
    Public Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' CType throws InvalidCastException if the hook does not implement IApplication, so m_pApp
        ' is only ever assigned an IApplication.
        m_pApp = CType(hook, ESRI.ArcGIS.Framework.IApplication)


    End Sub
End Class
