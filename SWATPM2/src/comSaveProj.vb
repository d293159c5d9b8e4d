' Adds an ArcMap command that saves the current map document under the project's .mxd name. ArcMap
' polls Enabled, which allows the command only while the application caption ends in mdb. OnClick
' builds the target path from that same caption, so the two members share one assumption about the
' caption text.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports Microsoft.VisualBasic.Compatibility

<ComClass("CFD78E5E-CF43-45CA-84A2-30F116A78CDC", "6D522C53-E3AB-457C-A9D4-8F324B01C536", "B4242F81-B68E-461C-BBF3-578BC519E55B"), _
 ProgId("SWAT_PM2.comSaveProj")> _
Public Class comSaveProj
	Implements ICommand
	Private m_pApp As IApplication
	ReadOnly Property Bitmap() As Integer Implements ICommand.Bitmap
		Get
			Return 0
		End Get
	End Property
	
	ReadOnly Property Caption() As String Implements ICommand.Caption
		Get
			Return "Save SWAT Project ..."
		End Get
	End Property
	
	ReadOnly Property Category() As String Implements ICommand.Category
		Get
			Return "SWAT Project Manager"
		End Get
	End Property
	
	ReadOnly Property Checked() As Boolean Implements ICommand.Checked
		Get
			Return False
		End Get
	End Property
	
	ReadOnly Property Enabled() As Boolean Implements ICommand.Enabled
		Get
			' OnClick relies on this check, which guarantees that the caption has at least three
			' characters to strip there.
			If Right(m_pApp.Caption, 3) = "mdb" Then
				Return True
			Else
				Return False
			End If
		End Get
	End Property
	
	ReadOnly Property HelpContextID() As Integer Implements ICommand.HelpContextID
		Get
			Return 0
		End Get
	End Property
	
	ReadOnly Property HelpFile() As String Implements ICommand.HelpFile
		Get
			Return Nothing
		End Get
	End Property
	
	ReadOnly Property Message() As String Implements ICommand.Message
		Get
			Return "Save current ArcSWAT Map Doc"
		End Get
	End Property
	
	ReadOnly Property Name() As String Implements ICommand.Name
		Get
			Return "Save_Project"
		End Get
	End Property
	
	Sub OnClick() Implements ICommand.OnClick
		Dim sMapDoc As String

        ' A caption of D:\Work\Basin.mdb gives D:\Work\Basin.mxd: the last three characters are
        ' replaced with mxd and the dot is kept.
        sMapDoc = Left(m_pApp.Caption, Len(m_pApp.Caption) - 3) & "mxd"
		
        m_pApp.SaveDocument(sMapDoc)
	End Sub
	
	Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
		m_pApp = hook
	End Sub
	
	ReadOnly Property Tooltip() As String Implements ICommand.Tooltip
		Get
			Return Nothing
		End Get
	End Property
End Class
