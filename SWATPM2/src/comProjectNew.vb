' Adds an ArcMap command that starts a new SWAT project. It offers to save the open document,
' replaces that document with a blank one built from the application's first template, then opens
' the project set-up form modally. OnCreate must run before OnClick, because the click reads
' templates from the IApplication hook that OnCreate stores and drives the document through it.
' Option Strict Off lets that hook be assigned from Object without an explicit cast.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports Microsoft.VisualBasic.Compatibility
Imports ESRI.ArcGIS.ArcMapUI

<ProgId("SWAT_PM2.comProjectNew"), _
 ComClass("9997B9C9-92EF-4085-BC37-CB43F59C7D77", "E53368EF-7232-4C34-8D70-BCB04D8317B1", "4E4E4107-7795-4A4D-BC4D-2E2496B3A200")> _
Public Class comProjectNew
	Implements ICommand
	
	
	Private m_pApp As IApplication
	
#Region "COM Registration Function(s)"
	<ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
		Call MxCommands.Register(regKey)
	End Sub
	
	<ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
		Call MxCommands.Unregister(regKey)
	End Sub
#End Region
	
	ReadOnly Property ICommand_Bitmap() As Integer Implements ICommand.Bitmap
		Get
			Return 0
		End Get
	End Property
	
	ReadOnly Property ICommand_Caption() As String Implements ICommand.Caption
		Get
			Return "New SWAT Project ..."
		End Get
	End Property
	
	ReadOnly Property ICommand_Category() As String Implements ICommand.Category
		Get
			Return "SWAT Project Manager"
		End Get
	End Property
	
	ReadOnly Property ICommand_Checked() As Boolean Implements ICommand.Checked
		Get
			Return False
		End Get
	End Property
	
	ReadOnly Property ICommand_HelpContextID() As Integer Implements ICommand.HelpContextID
		Get
			Return 0
		End Get
	End Property
	
	ReadOnly Property ICommand_HelpFile() As String Implements ICommand.HelpFile
		Get
			Return Nothing
		End Get
	End Property
	
	ReadOnly Property ICommand_Message() As String Implements ICommand.Message
		Get
			Return "Create a new SWAT project"
		End Get
	End Property
	
	ReadOnly Property ICommand_Name() As String Implements ICommand.Name
		Get
			Return "Project_New"
		End Get
	End Property
	
	ReadOnly Property ICommand_Enabled() As Boolean Implements ICommand.Enabled
		Get
			Return True
		End Get
	End Property
	
	ReadOnly Property ICommand_Tooltip() As String Implements ICommand.Tooltip
		Get
			Return Nothing
		End Get
	End Property
	
	Sub ICommand_OnClick() Implements ICommand.OnClick
		Dim sTemplate As String
		
        ' The template path is read before NewDocument because the new document is created from
        ' it. Index 0 is the first entry in the application's template list.
        Dim pTemplates As ITemplates = m_pApp.Templates
        sTemplate = pTemplates(0)
		
		If MsgBox("Save current document?", MsgBoxStyle.YesNo, "ArcSWAT") = MsgBoxResult.Yes Then
            m_pApp.SaveDocument()
		End If
		
        ' Passing False skips ArcMap's template chooser, so the document is built straight from
        ' sTemplate. If the user answered No above, this code never saves the earlier document.
        m_pApp.NewDocument(False, sTemplate)
		
		frmProjectNewForm = New frmProjectSetUp
		frmProjectNewForm.init(m_pApp)
		frmProjectNewForm.ShowDialog()
	End Sub
	
	Sub ICommand_OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
		m_pApp = hook
	End Sub
End Class
