' Provides the ArcMap command that opens the weather data definition form for a SWAT project. Its
' Enabled getter does more than report availability: each time it is evaluated, it resolves the
' install folder and treats the application caption as the path of the project database. It then
' reads the first MasterProgress row and fills the shared path variables, plus the bWritesEnabled
' flag that the single-file commands test. OnClick checks for a map layer named Watershed with a
' spatial reference before showing the form modally with the stored hook.
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports System.Data
Imports Microsoft.Win32
Imports System.Runtime.InteropServices.Marshal
Imports System.Math
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports System.Windows.Forms
Imports System.IO
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem

Namespace SWAT_InputFileGen
' ************************************************************************
'' <summary>
'' Wather station selection class
'' </summary>
' ************************************************************************
<ComClass("10C11082-A100-40AD-A09F-C5697C9DB201", "02EDC3CE-59A4-4C1F-8286-1A6D78239F00", "B0199BAC-037F-4EBE-893F-69B6E5A276BE"), ProgId("SWAT_InputFileGen.cmdWeather")> _
Public Class cmdWeather : Implements ICommand

    <ComRegisterFunction()> Overloads Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> Overloads Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

    Public ReadOnly Property Bitmap() As Integer Implements ICommand.Bitmap
        Get
        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ICommand.Caption
        Get
            Caption = "Weather Stations"
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ICommand.Category
        Get
            Category = "SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ICommand.Checked
        Get
        End Get
    End Property

    Public ReadOnly Property Enabled() As Boolean Implements ICommand.Enabled

        Get

            'enabled whenever there is a SWAT Access database
            'Weather
            If Application.UserAppDataRegistry.GetValue("SwatAppPath") Is Nothing Then
                ' When no SwatAppPath value is stored for the user yet, the folder of the running
                ' assembly is saved there with a trailing backslash.
                Dim appAsmbl As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
                Dim appAsmblPath As String = appAsmbl.Location
                strSWATAppPath = Path.GetDirectoryName(appAsmblPath) & "\"
                Application.UserAppDataRegistry.SetValue("SwatAppPath", strSWATAppPath)
            End If
            ' The path is read back on every evaluation, so a value already in the registry takes
            ' precedence over the assembly location.
            strSWATAppPath = Application.UserAppDataRegistry.GetValue("SwatAppPath").ToString()
            Dim FS As Scripting.FileSystemObject = CreateObject("Scripting.FileSystemObject")
            ' The host caption is used as the project database path. When no file of that name
            ' exists, the command is disabled before any database access.
            m_wsnOutGDB = m_pApp.Caption
            If FS.FileExists(m_wsnOutGDB) = False Then Return False

            m_wsnProject = FileDir(m_wsnOutGDB)
            Dim sFName As String, strGDBName As String
            sFName = FileName(m_wsnOutGDB)
            Dim pWSF As IFeatureWorkspace
            ' Precondition: MasterProgress holds at least one row. NextRow is called once, so
            ' every value below comes from the first row.
            pWSF = openAccessWorkspace(m_wsnOutGDB)
            'open the master progess table
            Dim pTable As ITable, pRow As IRow, pCursor As ICursor
            pTable = pWSF.OpenTable("MasterProgress")
            pCursor = pTable.Search(Nothing, False)
            pRow = pCursor.NextRow 'should be only one row in the table!
            strGDBName = pRow.Value(pRow.Fields.FindField("RasterGDB"))
            ' The raster database name is stored relative to the project folder. SwatGDB is kept
            ' exactly as read.
            m_wsnRasGDB = m_wsnProject & "\" & strGDBName
            'get name oftthe GDB with the SWAT geodatabase tables
            m_wsnSwatGDB = pRow.Value(pRow.Fields.FindField("SwatGDB"))

            m_wsnSoilsGDB = strSWATAppPath & "\Databases\SWAT_US_Soils.mdb"
            'get Grid name
            m_wsnGrid = m_wsnProject & "\Watershed\Grid"
            ' For project folder P, these become P\Watershed\text and
            ' P\Scenarios\Default\TxtInOut.
            m_wsnText = m_wsnProject & "\Watershed\text"
            m_wsnTextInOut = m_wsnProject & "\Scenarios\Default" & "\TxtInOut"

            ' DoneModelSetup is set to 1 by the Write All command after its full run. The
            ' resulting bWritesEnabled enables the single-file commands regardless of their own
            ' prerequisite flags.
            If pRow.Value(pRow.Fields.FindField("DoneModelSetup")) = 1 Then
                bWritesEnabled = True
            Else
                bWritesEnabled = False
            End If

            ' The weather command is available only once DoneSoilLand is 1. Both branches release
            ' the cursor before returning.
            If pRow.Value(pRow.Fields.FindField("DoneSoilLand")) = 1 Then
                ReleaseComObject(pCursor)
                pCursor = Nothing
                pRow = Nothing
                pTable = Nothing
                pWSF = Nothing
                Return True
            Else
                ReleaseComObject(pCursor)
                pCursor = Nothing
                pRow = Nothing
                pTable = Nothing
                pWSF = Nothing
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property HelpContextID() As Integer Implements ICommand.HelpContextID
        Get
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ICommand.HelpFile
        Get
        End Get
    End Property

    Public ReadOnly Property Message() As String Implements ICommand.Message
        Get
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ICommand.Name
        Get
            Name = "Weather Stations"
        End Get
    End Property

    Public Sub OnClick() Implements ICommand.OnClick

        ' Any runtime error in this handler jumps to errHandler2, which shows only a generic
        ' message.
        On Error GoTo errHandler2
        Dim pDoc As IMxDocument, i As Integer
        pDoc = m_pApp.Document
        ' An empty map and a map with no layer named Watershed both reach errHandler; the second
        ' case gets there by falling out of the loop.
        If pDoc.FocusMap.LayerCount = 0 Then GoTo errHandler
        For i = 0 To pDoc.FocusMap.LayerCount - 1
            If pDoc.FocusMap.Layer(i).Name = "Watershed" Then GoTo FoundLayer
        Next i
errHandler:
        MsgBox("WATERSHED THEME NOT FOUND", , "WeatherDataDefinition")
        Exit Sub
FoundLayer:
        Dim pSpatRef As ISpatialReference
        ' The form is created only after both the Watershed layer and a spatial reference have
        ' been found.
        pSpatRef = GiveSpatRef()
        If pSpatRef Is Nothing Then
            MsgBox("The Projection of Watershed is not defined", MsgBoxStyle.Critical, "Exiting")
            Exit Sub
        End If

        'initialize form
        frmWeatherDataDefinitionForm = New frmWeatherDataDefinition
        ' The form variable is not declared locally. It receives the application hook before
        ' ShowDialog blocks until the form closes.
        frmWeatherDataDefinitionForm.init(m_pApp)
        frmWeatherDataDefinitionForm.ShowDialog()
        ' Exiting here keeps normal completion from falling into errHandler2.
        Exit Sub

errHandler2:
        MsgBox("Error in ICommand_OnClick", MsgBoxStyle.Exclamation, vbNullString)
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate

        ' Enabled reads the caption and OnClick reads the document through this hook, so it must
        ' be set before either runs.
        m_pApp = hook

    End Sub

    Public ReadOnly Property Tooltip() As String Implements ICommand.Tooltip
        Get
        End Get
    End Property

End Class
End Namespace
