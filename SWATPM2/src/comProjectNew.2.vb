' Starts a new SWAT project from ArcMap. OnClick takes the first document template and offers to
' save the current map document. It then opens a new document from that template, and only after
' that shows the frmProjectSetUp dialog against the new document. Reg and Unreg list the class in
' the ArcMap commands category, and remove it, during COM registration. OnCreate keeps the
' application hook that OnClick relies on.
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Windows.Forms

<ComClass("9997B9C9-92EF-4085-BC37-CB43F59C7D77", "E53368EF-7232-4C34-8D70-BCB04D8317B1", "4E4E4107-7795-4A4D-BC4D-2E2496B3A200"), _
 Guid("9997B9C9-92EF-4085-BC37-CB43F59C7D77"), _
 ClassInterface(ClassInterfaceType.None), _
 ProgId("SWAT_PM2.comProjectNew")> _
Public Class comProjectNew
    Implements ESRI.ArcGIS.SystemUI.ICommand
    Private m_pApp As ESRI.ArcGIS.Framework.IApplication
    'Bitmaps can have a width and height of 16 pixels.
    'They can have up to 256 colors.
    'They have BMP file format.
    'They must be linked as embedded resources with the build action set to "Embedded Resource".
    'The icon is specified in the format: <default namespace>.<bitmap filename>

    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ' Adds the class to the MxCommands category when the assembly is registered for COM, which
        ' is how ArcMap discovers the command.
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub
    Public ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    Public ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "New SWAT Project ..."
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
            Return "Create a new SWAT project"
        End Get
    End Property
    Public ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "Project_New"
        End Get
    End Property
    ''' <summary>
    ''' Always True, so a new project can be started at any time.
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
        Dim myTemp As String
        Dim myTemplates As ESRI.ArcGIS.Framework.ITemplates

        ' Index 0 of Templates is used, so the new document is always based on the first template
        ' the application lists.
        myTemplates = m_pApp.Templates
        myTemp = myTemplates.Item(0)
        ' The prompt must come before NewDocument, which replaces the current document. Answering
        ' No moves on without saving. ApplicationModal keeps ArcMap from taking input until the
        ' user answers.
        If MsgBox("Save current document?", MsgBoxStyle.ApplicationModal + MsgBoxStyle.YesNo, "ArcSWAT") = vbYes Then
            m_pApp.SaveDocument()
        End If
        ' False suppresses the template picker; myTemp supplies the template path directly.
        m_pApp.NewDocument(False, myTemp)
        ' The setup dialog, stored in the shared frmProjectNewForm, opens on the fresh document.
        ' ShowDialog keeps OnClick waiting until the dialog closes.
        frmProjectNewForm = New frmProjectSetUp
        frmProjectNewForm.init(m_pApp)
        frmProjectNewForm.ShowDialog()

    End Sub
    Public Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = CType(hook, ESRI.ArcGIS.Framework.IApplication)
    End Sub

End Class
