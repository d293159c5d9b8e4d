' Adds an ArcMap command that lets the user browse for a SWAT project geodatabase and then opens
' the map document stored beside it. OnCreate keeps the IApplication hook. OnClick starts the
' browser at the location returned by GetLastBrowseLocation. Only when Dialogs_BrowseToPickData
' reports a pick does it derive the document path and ask ArcMap to open it. The command is always
' enabled and supplies its own tooltip.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports Microsoft.VisualBasic.Compatibility

<ProgId("SWAT_PM2.comProjectOpen"), _
 ComClass("FFF0712E-F179-44B2-8E7F-DAC211C57DAE", "BAE8F76B-008C-4918-802E-A7766833E7F9", "6BFE3867-FE65-49E2-BA02-59B00A5D29B8")> _
Partial Public Class comProjectOpen
	Implements ICommand
	
    Private m_pApp As IApplication
	
#Region "COM Registration Function(s)"
	''' <summary>
	''' Registers the class in ArcMap's commands component category at COM registration, so the
	''' command can be placed on toolbars and menus. Unreg removes that entry.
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
			Return "Open SWAT Geodatabase ..."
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
			Return "Open\Edit an existing ArcSWAT Project"
		End Get
	End Property
	
	ReadOnly Property ICommand_Name() As String Implements ICommand.Name
		Get
			Return "Project_Open"
		End Get
	End Property
	
	ReadOnly Property ICommand_Enabled() As Boolean Implements ICommand.Enabled
		Get
			Return True
		End Get
	End Property
	
	ReadOnly Property ICommand_Tooltip() As String Implements ICommand.Tooltip
		Get
			Return "Browse to an existing SWAT project and open it"
		End Get
	End Property
	
	''' <summary>
	''' A SWAT project is its geodatabase with the map document saved beside it (comSaveProj), so
	''' the chosen geodatabase's document is opened, as Open SWAT Map Document does.
	''' </summary>
	Sub ICommand_OnClick() Implements ICommand.OnClick
		Dim sProjectGDB As String = GetLastBrowseLocation()
		If Dialogs_BrowseToPickData(sProjectGDB, mshDATATYPE_OPENLAYER.eGDB_mshDATATYPE_OPENLAYER) Then
			' The path left in sProjectGDB after browsing loses its last three characters and
			' gains mxd, so C:\Proj\Demo.mdb becomes C:\Proj\Demo.mxd. A path shorter than three
			' characters would give Left a negative length and raise an error.
			m_pApp.OpenDocument(Left(sProjectGDB, Len(sProjectGDB) - 3) & "mxd")
		End If
	End Sub
	
	Sub ICommand_OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
		m_pApp = hook
	End Sub
End Class
