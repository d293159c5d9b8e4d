' Adds the ArcMap command that shows the About dialog. OnCreate keeps the application hook in
' m_pApp, and OnClick hands it to a new frmAbout before showing that form modally.
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs


<ComClass("16E8F878-FAF5-4E4C-9744-2A31352E52BD", "0F4A7248-E572-47AE-8317-157B9E76968E", "403285CF-68E7-4237-919E-4E42A4A2B21F"), _
ProgId("SWAT_PM2.comAbout")> _
Public Class comAbout
    Implements ESRI.ArcGIS.SystemUI.ICommand
    Private m_pApp As ESRI.ArcGIS.Framework.IApplication
    'Bitmaps can have a width and height of 16 pixels.
    'They can have up to 256 colors.
    'They have BMP file format.
    'They must be linked as embedded resources with the build action set to "Embedded Resource".
    'The icon is specified in the format: <default namespace>.<bitmap filename>

    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "About ArcGIS ArcSWAT ..."
        End Get
    End Property
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "SWAT Project Manager"
        End Get
    End Property
    ''' <summary>
    ''' A Get block with no Return gives the default value: Checked is False, HelpContextID is 0,
    ''' and HelpFile, Message and Tooltip are Nothing.
    ''' </summary>
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get

        End Get
    End Property
    ''' <summary>
    ''' Always True, so the About entry is never greyed out.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            Return True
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
            Return "About ArcGIS ArcSWAT"
        End Get
    End Property
    ''' <summary>
    ''' Each press builds a fresh form in the shared frmAboutForm variable, which replaces any
    ''' earlier instance.
    ''' </summary>
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        frmAboutForm = New frmAbout
        ' init runs before ShowDialog, so the form already holds the application reference while
        ' it is displayed.
        frmAboutForm.init(m_pApp)
        ' ShowDialog is modal: OnClick does not return, and ArcMap takes no input, until the
        ' dialog closes.
        frmAboutForm.ShowDialog()

    End Sub
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' CType throws InvalidCastException if the hook does not implement IApplication.
        m_pApp = CType(hook, ESRI.ArcGIS.Framework.IApplication)
    End Sub
    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property
End Class
