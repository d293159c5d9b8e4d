' Adds the ArcMap command that opens the land use and soil definition dialog, the first entry of
' the HRU menu. Enabled, which ArcMap polls, does the setup. It records the add-in folder, checks
' that the application caption names an existing project database and reads the first
' MasterProgress row. From that row it fills the shared paths for the raster and SWAT geodatabases
' and for the Watershed and Scenarios folders. The command is enabled only when that row's
' DoneWSDDel is 1, and bWsdDel mirrors the result. OnClick then builds a new frmLULS on the shared
' m_pApp and shows it modally.
Imports System
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Data.OleDb
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile

<ComClass("5AB88B8A-62E5-4269-9196-D02C921589C6", "2504669C-49F2-4279-AB47-9DA3D2FDE698", "035004E3-2BA9-4C3E-8777-9AD87CB16D32"), _
 Guid("5AB88B8A-62E5-4269-9196-D02C921589C6"), _
 ClassInterface(ClassInterfaceType.None), _
 ProgId("SWAT_HRUs.LUSoils")> _
Partial Public Class LUSoils
    Implements ICommand

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Adds the class to the ArcMap commands category at COM registration so LuLcMenu can list it
    ''' by ProgID.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        'Register and unregister the Extension category ID
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

#Region "ICommand implementation"


    'This is called to register your command with the Esri.esriArcMapUICommandsLib.esriArcMapUI command sub-system.
    Public Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate

    End Sub

    'This event handler is called when the command is clicked.
    Public Sub OnClick() Implements ICommand.OnClick

        ' A new form is created on every click and given the shared application set by
        ' Extension.Startup, since OnCreate stores nothing.
        frmLuSoils = New frmLULS

        frmLuSoils.init(m_pApp)
        frmLuSoils.ShowDialog()

    End Sub

    Public ReadOnly Property Caption() As String Implements ICommand.Caption
        Get
            Caption = COMMAND_CAPTION
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ICommand.Category
        Get
            Category = "&SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ICommand.Checked
        Get

        End Get
    End Property

    Public ReadOnly Property Enabled() As Boolean Implements ICommand.Enabled
        Get

            Dim MyAssembly As System.Reflection.Assembly
            MyAssembly = System.Reflection.Assembly.GetExecutingAssembly
            ' Folder of the running assembly, with a trailing backslash so file names can be
            ' appended directly.
            strSWATAppPath = System.IO.Path.GetDirectoryName(MyAssembly.Location) & "\"


            Dim fsoInFile As Scripting.FileSystemObject
            Dim pWorkspace As IFeatureWorkspace
            Dim pTable As ITable
            Dim pCursor As ICursor
            Dim pRow As IRow
            Dim strName As String
            Dim SwatGDB As String
            Dim RasterGDB As String
            fsoInFile = CreateObject("Scripting.FileSystemObject")

            ' The caption must be the full path of the project database file; otherwise bWsdDel is
            ' cleared and the getter exits returning its default, False.
            m_wsnOutGDB = m_pApp.Caption
            If fsoInFile.FileExists(m_wsnOutGDB) = False Then
                bWsdDel = False
                Exit Property

            End If
            m_wsnProject = FileDir(m_wsnOutGDB)
            strName = FileName(m_wsnOutGDB, False)
            pWorkspace = openAccessWorkspace(m_wsnOutGDB)
            pTable = pWorkspace.OpenTable("MasterProgress")
            pCursor = pTable.Search(Nothing, False)
            pRow = pCursor.NextRow

            ' RasterGDB is stored relative to the project folder and joined to it, while SwatGDB
            ' is used exactly as stored.
            RasterGDB = pRow.Value(pRow.Fields.FindField("RasterGDB"))
            m_wsnRasGDB = m_wsnProject & "\" & RasterGDB
            SwatGDB = pRow.Value(pRow.Fields.FindField("SwatGDB"))
            m_wsnSwatGDB = SwatGDB

            ' For example, if FileDir gives C:\Proj, m_wsnGrid becomes C:\Proj\Watershed\Grid and
            ' m_wsnTextInOut becomes C:\Proj\Scenarios\Default\TxtInOut. These paths are set on
            ' every poll, even when the command ends up disabled.
            m_wsnGrid = m_wsnProject & "\Watershed\Grid"
            m_wsnText = m_wsnProject & "\Watershed\text"

            m_wsnTextInOut = m_wsnProject & "\Scenarios\Default\TxtInOut"

            ' Only the value 1 enables the command; 0 or any other value falls through to the
            ' disabled branch.
            If pRow.Value(pRow.Fields.FindField("DoneWSDDel")) = 1 Then
                ' Releasing the cursor's COM object frees it at once instead of waiting for
                ' garbage collection; both exits do this before returning.
                Marshal.ReleaseComObject(pCursor)
                pCursor = Nothing
                pRow = Nothing
                pTable = Nothing
                pWorkspace = Nothing

                bWsdDel = True
                Return True
            End If

            Marshal.ReleaseComObject(pCursor)
            pCursor = Nothing
            pRow = Nothing
            pTable = Nothing
            pWorkspace = Nothing

            bWsdDel = False

            ' Sets the property's return value to False explicitly for the case where delineation
            ' is not marked done.
            Enabled = False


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
            Message = "Define Land Use and Soil data"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ICommand.Name
        Get
            Name = "Land Use and Soil Definition"
        End Get
    End Property

    Public ReadOnly Property Bitmap() As Integer Implements ICommand.Bitmap
        Get

        End Get
    End Property

    Public ReadOnly Property Tooltip() As String Implements ICommand.Tooltip
        Get
            Return "Define Land Use and Soil data"
        End Get
    End Property
#End Region

End Class
