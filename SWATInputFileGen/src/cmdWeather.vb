' Adds an ArcMap command that opens the weather station definition dialog. Its Enabled getter also
' reads project progress from the database named in the application caption. Each time Enabled is
' polled, it fills shared path fields for the project folder, raster and SWAT databases, soils
' database, grid, text and TxtInOut folders. It also sets the shared bWritesEnabled flag that the
' .rte, .sep, .sol, .sub, .swq and .wgn commands include in their own Enabled checks. OnClick
' needs a layer named Watershed with a defined spatial reference before it shows the dialog
' modally.
Option Explicit On

Imports System.Windows.Forms
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports System.IO
Namespace SWAT_InputFileGen

'==========================================================
' The following attributes determine what appears in the registry
' when this extension is registered. The ProgId attribute plays the
' same role in .NET components as the PROGID macro plays in the
' ATL generated code for C++ components.
'==========================================================
<System.Runtime.InteropServices.ComVisible(True)> _
<System.Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdWeather")> _
<Microsoft.VisualBasic.ComClass("10C11082-A100-40AD-A09F-C5697C9DB201", "02EDC3CE-59A4-4C1F-8286-1A6D78239F00", "B0199BAC-037F-4EBE-893F-69B6E5A276BE")> _
Public Class cmdWeather
    Implements ESRI.ArcGIS.SystemUI.ICommand


#Region "Component Category Registration"
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Shared Sub Reg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Shared Sub Unreg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub

#End Region

#Region "COM Registration Function(s)"

    '=================================================================================================================
    'Function that is called during export screen to determine if command item is enabled based on processing already completed
    '=================================================================================================================
    Private ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            Dim pTableCursor As ICursor
            Dim pFSO As Scripting.FileSystemObject
            Dim pFWks3 As IFeatureWorkspace
            Dim pTable3 As ITable
            Dim pRow3 As IRow
            Dim strRasterGDB As String
            Dim strSWATGDB As String
            Dim strFileName As String
            Dim thisAssembly As System.Reflection.Assembly
            Dim strSwatInputApplicationPath As String

            ' The application folder is cached per user in the registry. On first use it is taken
            ' from the folder of this assembly, with a trailing backslash, and stored there so
            ' later calls reuse it.
            If Application.UserAppDataRegistry.GetValue("SwatAppPath") Is Nothing Then
                thisAssembly = System.Reflection.Assembly.GetExecutingAssembly()
                strSwatInputApplicationPath = thisAssembly.Location
                strSWATAppPath = System.IO.Path.GetDirectoryName(strSwatInputApplicationPath) & "\"
                Application.UserAppDataRegistry.SetValue("SwatAppPath", strSWATAppPath)
            End If
            ' The path is read back in every case, so a value already stored in the registry wins
            ' over the assembly location.
            strSWATAppPath = Application.UserAppDataRegistry.GetValue("SwatAppPath").ToString()
            pFSO = CreateObject("Scripting.FileSystemObject")

            ' The application caption is treated as the full path of the project database. When it
            ' names no existing file, the command is disabled and none of the shared paths below
            ' are changed.
            m_wsnOutGDB = m_pApp.Caption
            If Not pFSO.FileExists(m_wsnOutGDB) Then
                Return False
            End If
            m_wsnProject = FileDir(m_wsnOutGDB)
            strFileName = FileName(m_wsnOutGDB, False)

            pFWks3 = openAccessWorkspace(m_wsnOutGDB)

            ' Only the first MasterProgress row is read, so the table must hold at least one row.
            ' NextRow returns Nothing on an empty table, and the row is used below without a
            ' check.
            pTable3 = pFWks3.OpenTable("MasterProgress")
            pTableCursor = pTable3.Search(Nothing, False)

            pRow3 = pTableCursor.NextRow 'get first row in Master Progress table to check for processing completed
            strRasterGDB = pRow3.Value(pRow3.Fields.FindField("RasterGDB"))
            ' RasterGDB is stored relative to the project folder and is joined to it here, while
            ' SwatGDB is used exactly as stored.
            m_wsnRasGDB = m_wsnProject & "\" & strRasterGDB
            strSWATGDB = pRow3.Value(pRow3.Fields.FindField("SwatGDB"))
            m_wsnSwatGDB = strSWATGDB

            ' The soils database path is built from the application folder found above, not from
            ' the project folder.
            m_wsnSoilsGDB = strSWATAppPath & "\Databases\SWAT_US_Soils.mdb"
            ' Project paths hang off the folder that holds the project database. With the database
            ' in D:\Proj, this gives D:\Proj\Watershed\Grid and the next line gives
            ' D:\Proj\Watershed\text.
            m_wsnGrid = m_wsnProject & "\Watershed\Grid"
            m_wsnText = m_wsnProject & "\Watershed\text"
            m_wsnTextInOut = m_wsnProject & "\Scenarios\Default\TxtInOut"
            'once the model setup is done, the write commands are enabled
            If pRow3.Value(pRow3.Fields.FindField("DoneModelSetup")) = 1 Then
                ' bWritesEnabled is shared, and each write command ORs it into its own Enabled
                ' check. Polling this getter is what unlocks them all once DoneModelSetup is 1.
                bWritesEnabled = True
            Else
                bWritesEnabled = False
            End If
            ' DoneSoilLand is copied to a local because the row's COM wrapper is released on the
            ' next line and cannot be read afterwards.
            Dim bDoneSoilLand As Boolean = (pRow3.Value(pRow3.Fields.FindField("DoneSoilLand")) = 1)
            ' The row and cursor are released explicitly, so their COM references end now instead
            ' of at garbage collection. The table and workspace are only set to Nothing.
            If System.Runtime.InteropServices.Marshal.IsComObject(pRow3) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pRow3)
            If System.Runtime.InteropServices.Marshal.IsComObject(pTableCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pTableCursor)
            ' This command's own state depends only on DoneSoilLand. DoneSoilLand 1 with
            ' DoneModelSetup 0 enables this button while the write commands fall back on their own
            ' flags.
            If bDoneSoilLand Then
                pTableCursor = Nothing
                pRow3 = Nothing
                pTable3 = Nothing
                pFWks3 = Nothing
                Return True
            Else
                pTableCursor = Nothing
                pRow3 = Nothing
                pTable3 = Nothing
                pFWks3 = Nothing
                Return False
            End If
        End Get
    End Property

#End Region

    Public Sub New()
        MyBase.New()

    End Sub


#Region "ICommand Implementation"

    Private ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            Return 0
        End Get
    End Property
    Private ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Weather Stations"
        End Get
    End Property
    Private ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "SWAT Tools"
        End Get
    End Property
    Private ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
            Return False
        End Get
    End Property
    Private ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            Return 0
        End Get
    End Property
    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            Return Nothing
        End Get
    End Property
    Private ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            Return Nothing
        End Get
    End Property
    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "Weather Stations"
        End Get
    End Property
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' Any runtime error in the layer checks or the dialog jumps to the single generic message
        ' at the end.
        On Error GoTo ErrorHandler

        Dim pMxDoc As IMxDocument = m_pApp.Document

        ' An empty map gets the same message as a map without a Watershed layer.
        If pMxDoc.FocusMap.LayerCount = 0 Then
            MsgBox("WATERSHED THEME NOT FOUND", MsgBoxStyle.OkOnly, "WeatherDataDefinition")
            Exit Sub
        End If
        Dim j As Integer
        For j = 0 To pMxDoc.FocusMap.LayerCount - 1
            ' The layer name must equal Watershed exactly under the default binary comparison.
            ' Only the first matching layer is acted on, because the sub exits after it.
            If pMxDoc.FocusMap.Layer(j).Name = "Watershed" Then
                ' A Nothing result from GiveSpatRef is treated as an undefined projection, and the
                ' dialog is not opened.
                If GiveSpatRef() Is Nothing Then
                    MsgBox("The Projection of Watershed is not defined", MsgBoxStyle.Critical, "Exiting")
                    Exit Sub
                End If
                ' A new form is created on every click and kept in the shared
                ' frmWeatherDataDefinitionForm field. init hands it the application, and then
                ' ShowDialog blocks until the user closes the form.
                frmWeatherDataDefinitionForm = New frmWeatherDataDefinition

                frmWeatherDataDefinitionForm.init(m_pApp)
                frmWeatherDataDefinitionForm.ShowDialog()
                Exit Sub
            End If
        Next j

        ' This line is reached only when the loop found no layer named Watershed.
        MsgBox("WATERSHED THEME NOT FOUND", MsgBoxStyle.OkOnly, "WeatherDataDefinition")
        Exit Sub

ErrorHandler:
        MsgBox("Error in ICommand_OnClick", MsgBoxStyle.Exclamation)
    End Sub
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' DirectCast throws if the hook is not an IApplication. The stored reference is what the
        ' Enabled getter reads the caption from.
        m_pApp = DirectCast(hook, ESRI.ArcGIS.Framework.IApplication)
    End Sub
    Private ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Return Nothing
        End Get
    End Property

#End Region

End Class

End Namespace
