' Adds the ArcMap command that opens the HRU definition dialog. Enabled, which ArcMap polls,
' treats the application caption as the path of the project database. It opens that database's
' MasterProgress table and reads NumLuClasses from the first row, and the command is enabled only
' when that count is above zero. As side effects it sets the shared m_wsnOutGDB, m_wsnProject and
' lNumberOfLuClasses, and the last of these also drives ComHruReports.Enabled. OnClick builds a
' new frmHRUs on the shared m_pApp set by Extension.Startup, because OnCreate keeps no hook.
Imports System
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SystemUI
Imports Microsoft.Win32
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem

<ComClass("F0E56F8D-E027-4A2F-A795-C4AFE848EA01", "869C840A-AF54-4DB2-9079-C861FE1FB7CB", "CA429E69-7A35-40FF-8434-B892664901A7"), _
 Guid("F0E56F8D-E027-4A2F-A795-C4AFE848EA01"), _
 ClassInterface(ClassInterfaceType.None), _
 ProgId("SWAT_HRUs.HRUsCom")> _
Partial Public Class HRUsCom
    Implements ICommand

    #Region "COM Registration Function(s)"
        ''' <summary>
        ''' Registers the class in the ArcMap commands category during COM registration so menus
        ''' such as LuLcMenu can list it.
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

        ' A new form is built on each click; the earlier instance is not disposed here.
        frmHRUsForm = New frmHRUs

        frmHRUsForm.init(m_pApp)
        frmHRUsForm.ShowDialog()


    End Sub

    Public ReadOnly Property Enabled() As Boolean Implements ICommand.Enabled
        Get

            Dim fsoInFile As Scripting.FileSystemObject
            Dim pWorkspace As IFeatureWorkspace
            Dim pTable As ITable
            Dim pCursor As ICursor
            Dim pRow As IRow
            Dim strName As String

            fsoInFile = CreateObject("Scripting.FileSystemObject")

            ' The caption is used as a file path; when no such file exists, bWsdDel is cleared and
            ' the getter leaves at once, returning its default of False.
            m_wsnOutGDB = m_pApp.Caption
            If fsoInFile.FileExists(m_wsnOutGDB) = False Then
                bWsdDel = False
                Exit Property

            End If
            m_wsnProject = FileDir(m_wsnOutGDB)
            strName = FileName(m_wsnOutGDB, False)

            ' The database is opened as a workspace through openAccessWorkspace, and
            ' MasterProgress must have at least one row, because only the first row is read.
            pWorkspace = openAccessWorkspace(m_wsnOutGDB)
            pTable = pWorkspace.OpenTable("MasterProgress")
            pCursor = pTable.Search(Nothing, False)
            pRow = pCursor.NextRow
            ' Kept in the shared count so the reports command sees the same value without opening
            ' the table again.
            lNumberOfLuClasses = pRow.Value(pRow.Fields.FindField("NumLuClasses"))

            ' Dropping the references lets the cursor, table and workspace be released at the next
            ' garbage collection.
            pCursor = Nothing
            pRow = Nothing
            pTable = Nothing
            pWorkspace = Nothing

            If lNumberOfLuClasses > 0 Then
                Return True
            Else
                Return False
            End If


        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ICommand.Checked
        Get

        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ICommand.Name
        Get
            Return "Define HRUs"
        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ICommand.Caption
        Get
            Return COMMAND_CAPTION
        End Get
    End Property

    Public ReadOnly Property Tooltip() As String Implements ICommand.Tooltip
        Get
            Return "Define HRUs"
        End Get
    End Property

    Public ReadOnly Property Message() As String Implements ICommand.Message
        Get
            Return "Define HRUs"
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ICommand.HelpFile
        Get

        End Get
    End Property

    Public ReadOnly Property HelpContextID() As Integer Implements ICommand.HelpContextID
        Get

        End Get
    End Property

    Public ReadOnly Property Bitmap() As Integer Implements ICommand.Bitmap
        Get

        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ICommand.Category
        Get
            Return "&SWAT Tools"
        End Get
    End Property

    #End Region
End Class
