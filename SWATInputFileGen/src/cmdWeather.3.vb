' Adds the SWAT Tools command that opens the weather station dialog, and its Enabled getter also
' loads the project context the other commands rely on. Each time ArcMap polls Enabled, it
' resolves the application folder from the registry, reads the MasterProgress table of the
' geodatabase named by the application caption, fills the shared path variables and sets the
' shared bWritesEnabled flag. OnClick opens the dialog only when a Watershed layer exists and has
' a spatial reference.
Option Explicit On

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices

Namespace SWAT_InputFileGen
<System.Runtime.InteropServices.ComVisible(True)> _
<Microsoft.VisualBasic.ComClass("10C11082-A100-40AD-A09F-C5697C9DB201", "02EDC3CE-59A4-4C1F-8286-1A6D78239F00", "B0199BAC-037F-4EBE-893F-69B6E5A276BE")> _
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> _
<System.Runtime.InteropServices.Guid("10C11082-A100-40AD-A09F-C5697C9DB201")> _
<System.Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdWeather")> Public Class cmdWeather
    Implements ESRI.ArcGIS.SystemUI.ICommand


    Public Sub New()
        MyBase.New()
    End Sub

    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Weather Stations"

        End Get
    End Property
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "SWAT Tools"

        End Get
    End Property
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get

        End Get
    End Property
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            Dim pFWorkspace As IFeatureWorkspace
            Dim pNewTable As ITable
            Dim pCursor As ICursor
            Dim pRow As IRow


            Dim strtemp As String
            Dim pAssemblies As Assembly
            Dim pAsmName As String

            ''''Set module variable strSWATAppPath


            If System.Windows.Forms.Application.UserAppDataRegistry.GetValue("SwatAppPath") Is Nothing Then
                pAssemblies = System.Reflection.Assembly.GetExecutingAssembly
                pAsmName = pAssemblies.Location
                strSWATAppPath = Path.GetDirectoryName(pAsmName) & "\"
                System.Windows.Forms.Application.UserAppDataRegistry.SetValue("SwatAppPath", strSWATAppPath)
            End If
            strSWATAppPath = System.Windows.Forms.Application.UserAppDataRegistry.GetValue("SwatAppPath").ToString

            Dim FileSystemObj As Scripting.FileSystemObject = CreateObject("Scripting.FileSystemObject")
            '''''''Output Geodatabases
            m_wsnOutGDB = m_pApp.Caption

            ' When no file exists at the captioned path, the command stays disabled and none of
            ' the project paths below are refreshed.
            If FileSystemObj.FileExists(m_wsnOutGDB) = False Then
                Return False
            End If
            '''''''''''''''''
            m_wsnProject = FileDir(m_wsnOutGDB)
            ''''''''''''''''
            strtemp = FileName(m_wsnOutGDB)
            pFWorkspace = openAccessWorkspace(m_wsnOutGDB)
            pNewTable = pFWorkspace.OpenTable("MasterProgress")
            pCursor = pNewTable.Search(Nothing, False)
            ' Only the first row of MasterProgress is read: RasterGDB is joined to the project
            ' folder, while SwatGDB is used exactly as stored.
            pRow = pCursor.NextRow

            strtemp = CStr(pRow.Value(pRow.Fields.FindField("RasterGDB")))
            m_wsnRasGDB = m_wsnProject & "\" & strtemp

            strtemp = CStr(pRow.Value(pRow.Fields.FindField("SwatGDB")))
            m_wsnSwatGDB = strtemp

            m_wsnSoilsGDB = strSWATAppPath & "\Databases\SWAT_US_Soils.mdb"

            ' Working folders derive from the project folder: for a project folder P, the default
            ' scenario text folder is P\Scenarios\Default\TxtInOut.
            m_wsnGrid = m_wsnProject & "\Watershed\Grid"
            m_wsnText = m_wsnProject & "\Watershed\text"

            m_wsnTextInOut = m_wsnProject & "\Scenarios\Default\TxtInOut"


            ' The writer commands' Enabled getters accept bWritesEnabled in place of their own
            ' flags, so a stored value of 1 enables them the next time this getter is polled.
            If pRow.Value(pRow.Fields.FindField("DoneModelSetup")) = 1 Then
                bWritesEnabled = True
            Else
                bWritesEnabled = False
            End If
            '''''''''''''''''
            If pRow.Value(pRow.Fields.FindField("DoneSoilLand")) = 1 Then
                ' The cursor is released in both branches because this getter is polled repeatedly
                ' and each call opens a new cursor.
                Marshal.ReleaseComObject(pCursor)
                pCursor = Nothing
                pRow = Nothing
                pNewTable = Nothing
                pFWorkspace = Nothing

                Return True
            Else
                Marshal.ReleaseComObject(pCursor)
                pCursor = Nothing
                pRow = Nothing
                pNewTable = Nothing
                pFWorkspace = Nothing

            End If
            ''''''''''

            Return False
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
            Return "Weather Stations"

        End Get
    End Property
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' Any runtime error below jumps to errhand, which shows a single generic message.
        On Error GoTo errhand
        Dim pMxDoc As IMxDocument
        pMxDoc = m_pApp.Document

        ' An empty map and a map with no layer named Watershed get the same message; a match jumps
        ' past the second message to okay.
        If pMxDoc.FocusMap.LayerCount = 0 Then
            MsgBox("WATERSHED THEME NOT FOUND", MsgBoxStyle.OkOnly, "WeatherDataDefinition")
            Exit Sub
        End If
        Dim kLayer As Integer
        For kLayer = 0 To pMxDoc.FocusMap.LayerCount - 1
            If pMxDoc.FocusMap.Layer(kLayer).Name = "Watershed" Then
                GoTo okay
            End If
        Next
        MsgBox("WATERSHED THEME NOT FOUND", MsgBoxStyle.OkOnly, "WeatherDataDefinition")
        Exit Sub
okay:

        If GiveSpatRef() Is Nothing Then
            MsgBox("The Projection of Watershed is not defined", MsgBoxStyle.Critical, "Exiting")
            Exit Sub
        End If
        ' The dialog gets the application hook and is shown modally, so OnClick returns only after
        ' the dialog closes.
        frmWeatherDataDefinitionForm = New frmWeatherDataDefinition
        frmWeatherDataDefinitionForm.init(m_pApp)
        frmWeatherDataDefinitionForm.ShowDialog()
        Exit Sub
errhand:
        MsgBox("Error in ICommand_OnClick", MsgBoxStyle.Exclamation)
    End Sub


    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = hook
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property
End Class
End Namespace
