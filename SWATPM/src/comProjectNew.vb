' Declares the New SWAT Project command. OnCreate stores the application hook. OnClick reads the
' first document template path, offers to save the current document, opens a new document from
' that template and then shows frmProjectSetUp modally. Reg and Unreg handle the ArcMap command
' category during COM registration.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Utility.CATIDs
Imports System.Runtime.InteropServices


Namespace SWAT_PM
<ProgId("SWAT_PM.comProjectNew")> _
<ComClass("9997B9C9-92EF-4085-BC37-CB43F59C7D77", "E53368EF-7232-4C34-8D70-BCB04D8317B1", "4E4E4107-7795-4A4D-BC4D-2E2496B3A200")> _
   Public Class comProjectNew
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

    Public ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property

    Public ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            ICommand_Caption = "New SWAT Project ..."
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
            ICommand_Message = "Create a new SWAT project"
        End Get
    End Property

    Public ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            ICommand_Name = "Project_New"
        End Get
    End Property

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
        Dim configPath As String
        Dim docTemplates As ESRI.ArcGIS.Framework.ITemplates
        ' Item(0) takes the first entry of the application's template list as the template for the
        ' new document.
        docTemplates = CType(m_pApp.Templates, ESRI.ArcGIS.Framework.ITemplates)
        configPath = docTemplates.Item(0)
        ' OkOnly is 0 and YesNo is 4, so the sum 4 shows Yes and No buttons; only Yes saves, and
        ' No goes straight on to the new document.
        If MsgBox("Save current document?", MsgBoxStyle.OkOnly + MsgBoxStyle.YesNo, "ArcSWAT") = MsgBoxResult.Yes Then
            ' Saving comes before NewDocument because the next call replaces the current document.
            m_pApp.SaveDocument()
        End If
        ' False skips the template selection dialog, so the document is made directly from
        ' configPath.
        m_pApp.NewDocument(False, configPath)

        ' The set-up form is shown only after the new document exists, and init hands it the same
        ' application hook.
        frmProjectNewForm = New frmProjectSetUp
        frmProjectNewForm.init(m_pApp)
        ' ShowDialog keeps OnClick waiting until the set-up form closes.
        frmProjectNewForm.ShowDialog()


    End Sub

    Dim m_pApp As ESRI.ArcGIS.Framework.IApplication
    Public Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = hook
    End Sub

    
End Class
End Namespace
