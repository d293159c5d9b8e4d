' Adds an ArcMap command, listed under the SWAT Project Manager category, that opens the
' project-deletion dialog. The framework calls OnCreate first, and OnCreate keeps the application
' hook in m_pApp. OnClick later passes that same reference to the form's init before showing the
' form modally, so the form can reach the running ArcMap session. The command is always enabled
' and never checked.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports Microsoft.VisualBasic.Compatibility
Imports ESRI.ArcGIS.ArcMapUI

<ProgId("SWAT_PM2.comProjectDelete"), ComClass("1E915214-A619-4CF5-A072-E0CCCF932D58", "99A08507-560D-406B-883A-3D28D5456FA6", "8A8A24C6-CD2F-4900-9873-A5E136E682E5")> _
Public Class comProjectDelete
	Implements ICommand
    Private m_pApp As IApplication
    
#Region "COM Registration Function(s)"
	''' <summary>
	''' Runs at COM registration so that ArcMap finds the class in its commands component category.
	''' Unreg removes that entry when the assembly is unregistered.
	''' </summary>
	<ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub
	<ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub
#End Region
	
	ReadOnly Property ICommand_Bitmap() As Integer Implements ICommand.Bitmap
		Get
			Return 0
		End Get
	End Property
	
	ReadOnly Property ICommand_Caption() As String Implements ICommand.Caption
		Get
			Return "Delete SWAT Project..."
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
			Return "Delete files and folders of an existing SWAT project"
		End Get
	End Property
	
	ReadOnly Property ICommand_Name() As String Implements ICommand.Name
		Get
			Return "Project_Delete"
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
	
	Public Sub ICommand_OnClick() Implements ICommand.OnClick

		' Each click builds a fresh form and stores it in frmProjectDeleteForm rather than in a
		' local. init must run before ShowDialog, which blocks until the user closes the dialog.
		frmProjectDeleteForm = New frmProjectDelete
		frmProjectDeleteForm.init(m_pApp)
		frmProjectDeleteForm.ShowDialog()

	End Sub
	
	Public Sub ICommand_OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
            m_pApp = CType(hook, IApplication)
	End Sub
End Class
