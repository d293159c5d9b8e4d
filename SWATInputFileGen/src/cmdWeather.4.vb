' Adds the ArcMap command that opens the weather station definition form. Its Enabled getter also
' refreshes the project state shared by the other commands. Each time ArcMap polls it, the getter
' does several things: it resolves the application folder from the user registry and treats the
' application caption as the project database path. It then reads the first MasterProgress row to
' set shared paths and the bWritesEnabled flag. OnClick checks for a layer named Watershed and for
' a defined spatial reference before showing frmWeatherDataDefinition modally. Any error raised
' inside OnClick ends in one generic message.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Utility.CATIDs
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.IO
Imports System.Runtime.InteropServices

Namespace SWAT_InputFileGen
<Guid("10C11082-A100-40AD-A09F-C5697C9DB201"), _
 ClassInterface(ClassInterfaceType.None), _
 ComClass("10C11082-A100-40AD-A09F-C5697C9DB201", "02EDC3CE-59A4-4C1F-8286-1A6D78239F00", "B0199BAC-037F-4EBE-893F-69B6E5A276BE"), _
 ProgId("SWAT_InputFileGen.cmdWeather")> _
Public Class cmdWeather
    Implements ESRI.ArcGIS.SystemUI.ICommand
#Region "COM Registration Function(s)"
    ''' <summary>
    ''' COM registration entry. It adds the class to ArcMap's command category.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' Removes the category entry on unregistration.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The empty getter yields 0.
    ''' </summary>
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
            Dim fso As Scripting.FileSystemObject
            Dim pTable As ESRI.ArcGIS.Geodatabase.ITable
            Dim wksFName As String
            ' On first use no SwatAppPath value exists yet. It is seeded with the folder of the
            ' running assembly plus a trailing backslash, and later calls reuse the stored value.
            If System.Windows.Forms.Application.UserAppDataRegistry.GetValue("SwatAppPath") Is Nothing Then
                Dim asm As System.Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
                Dim thisSWATPath As String = asm.Location
                strSWATAppPath = System.IO.Path.GetDirectoryName(thisSWATPath) & "\"
                System.Windows.Forms.Application.UserAppDataRegistry.SetValue("SwatAppPath", strSWATAppPath)
            End If
            ' Read back in every case, so a value already in the registry wins over the assembly
            ' location.
            strSWATAppPath = System.Windows.Forms.Application.UserAppDataRegistry.GetValue("SwatAppPath").ToString()

            fso = CreateObject("Scripting.FileSystemObject")
            ' The application caption is taken as the path of the project database. If no file
            ' exists at that path, the command is disabled before any table is opened.
            m_wsnOutGDB = m_pApp.Caption

            'check for .mdb
            If fso.FileExists(m_wsnOutGDB) = False Then
                Enabled = False
                Exit Property
            End If

            ' The project folder is the directory holding the database, and the Watershed and
            ' Scenarios paths below are built from it.
            m_wsnProject = FileDir(m_wsnOutGDB)

            Dim m_PFeatureWorkspace As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace
            Dim pcurMasProg As ICursor
            Dim prowMasProg As IRow

            Dim sRasGDB As String 'raster geodatabase path
            Dim sSwatGDB As String 'SWAT geodatabase path

            wksFName = FileName(m_wsnOutGDB, False)
            m_PFeatureWorkspace = openAccessWorkspace(m_wsnOutGDB)

            ' Only the first MasterProgress row is read. The table must hold at least one row,
            ' because prowMasProg is used without a Nothing check.
            pTable = m_PFeatureWorkspace.OpenTable("MasterProgress")
            pcurMasProg = pTable.Search(Nothing, False)
            prowMasProg = pcurMasProg.NextRow
            'check raster GDB
            sRasGDB = prowMasProg.Value(prowMasProg.Fields.FindField("RasterGDB"))

            ' RasterGDB is stored relative to the project folder, whereas SwatGDB is used as it
            ' stands.
            m_wsnRasGDB = m_wsnProject & "\" & sRasGDB    'raster geodata base path
            'check swat GDB
            sSwatGDB = prowMasProg.Value(prowMasProg.Fields.FindField("SwatGDB"))
            m_wsnSwatGDB = sSwatGDB
            ' The soils database is located under the application folder from the registry, not
            ' under the project.
            m_wsnSoilsGDB = strSWATAppPath & "\Databases\SWAT_US_Soils.mdb"
            m_wsnGrid = m_wsnProject & "\Watershed\Grid"
            m_wsnText = m_wsnProject & "\Watershed\text"
            m_wsnTextInOut = m_wsnProject & "\Scenarios\Default\TxtInOut"

            ' DoneModelSetup equal to 1, which cmdWriteAll stores after a full write, sets the
            ' shared bWritesEnabled. The separate Sub, Swq and Wgn commands consult that flag.
            If prowMasProg.Value(prowMasProg.Fields.FindField("DoneModelSetup")) = 1 Then
                bWritesEnabled = True
            Else
                bWritesEnabled = False
            End If
            ' DoneSoilLand alone decides whether this command is enabled. Both branches release
            ' the COM cursor at once rather than leaving it to garbage collection.
            If prowMasProg.Value(prowMasProg.Fields.FindField("DoneSoilLand")) = 1 Then
                Marshal.ReleaseComObject(pcurMasProg)
                pcurMasProg = Nothing
                prowMasProg = Nothing
                pTable = Nothing
                m_PFeatureWorkspace = Nothing


                Enabled = True
            Else
                Marshal.ReleaseComObject(pcurMasProg)
                pcurMasProg = Nothing
                prowMasProg = Nothing
                pTable = Nothing
                m_PFeatureWorkspace = Nothing

                Enabled = False

            End If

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
            Name = "Weather Stations"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        Dim pMxDoc As IMxDocument
        Dim ilayer As Integer
        ' Any failure from here on, including a failure inside the form, jumps to ErrorHandler.
        On Error GoTo ErrorHandler

        pMxDoc = m_pApp.Document
        ' An empty map cannot contain the Watershed layer, so the loop is skipped.
        If pMxDoc.FocusMap.LayerCount = 0 Then
            'No Watershed layer found.
            MsgBox("WATERSHED THEME NOT FOUND", , "WeatherDataDefinition")
            Exit Sub
        Else
            For ilayer = 0 To pMxDoc.FocusMap.LayerCount - 1
                ' Matches the layer name exactly, and case-sensitively under the default Option
                ' Compare Binary. The GoTo leaves the loop at the first match and skips the
                ' not-found message.
                If pMxDoc.FocusMap.Layer(ilayer).Name = "Watershed" Then
                    GoTo WatershedFound
                End If
            Next
            'No Watershed Layer Found.
            MsgBox("WATERSHED THEME NOT FOUND", , "WeatherDataDefinition")
            Exit Sub
WatershedFound:
        End If

        ' GiveSpatRef returning Nothing is treated as an undefined projection, and the form is not
        ' opened.
        If GiveSpatRef() Is Nothing Then
            MsgBox("The Projection of Watershed is not defined", MsgBoxStyle.Critical, "Exiting")
            Exit Sub
        End If

        ' A new form instance is built on each click. It is given the application through init
        ' before ShowDialog, which blocks until the form is closed.
        frmWeatherDataDefinitionForm = New frmWeatherDataDefinition()
        frmWeatherDataDefinitionForm.init(m_pApp)
        frmWeatherDataDefinitionForm.ShowDialog()

        Exit Sub
' Reached only through On Error, because the normal path exits just above.
ErrorHandler:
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
