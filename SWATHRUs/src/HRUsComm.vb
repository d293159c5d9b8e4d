' Provides the Define HRUs command, which opens the HRU definition form. Most of the work happens
' in Enabled, which treats the application caption as the path of the project database. It opens
' the database's MasterProgress table and copies the land use class count into shared state, and
' that count also enables ComHruReports. OnClick relies on m_pApp from Extension.Startup, because
' OnCreate keeps no hook.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.SystemUI
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs

<ComClass("F0E56F8D-E027-4A2F-A795-C4AFE848EA01", "869C840A-AF54-4DB2-9079-C861FE1FB7CB", "CA429E69-7A35-40FF-8434-B892664901A7"), _
  ProgId("SWAT_HRUs.HRUsCom")> Public Class HRUsCom
    Implements ESRI.ArcGIS.SystemUI.ICommand

    ''' <summary>
    ''' Shared, so the caption can be read without an instance of the command.
    ''' </summary>
    Public Shared ReadOnly COMMAND_CAPTION As String = "Define HRUs"
    '-------------------------------------------------------------------

#Region "COM Registration Function(s)"
    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
        ' Adds the class to the ArcMap commands category so menus such as LuLcMenu can reference
        ' it by ProgID.
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub
#End Region


    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return COMMAND_CAPTION
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "&SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Runs each time the framework refreshes command state, so every refresh reopens the database
    ''' and rereads the progress table.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            Dim pRow As ESRI.ArcGIS.Geodatabase.IRow
            Dim pCursor As ESRI.ArcGIS.Geodatabase.ICursor
            Dim pWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace
            Dim pFeatureWorkspace As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace
            Dim pTable As ESRI.ArcGIS.Geodatabase.ITable
            Dim strWatershedValidate As String
            'Check to see if the Progress file exists on this project
            Dim fsoScript As Scripting.FileSystemObject = CreateObject("Scripting.FileSystemObject")
            ' The window caption is expected to hold the full path of the project database file.
            m_wsnOutGDB = m_pApp.Caption
            ' If no file exists at that path, for example for an unsaved map, the command is
            ' disabled and bWsdDel is cleared before any database access.
            If (fsoScript.FileExists(m_wsnOutGDB) = False) Then
                bWsdDel = False
                Return False
            End If
            ' m_wsnProject is the shared project folder that other code builds paths on.
            m_wsnProject = FileDir(m_wsnOutGDB)
            Dim sWshFile As String = m_wsnOutGDB
            strWatershedValidate = FileName(sWshFile, False)

            pFeatureWorkspace = openAccessWorkspace(m_wsnOutGDB)
            pTable = pFeatureWorkspace.OpenTable("MasterProgress")

            pCursor = pTable.Search(Nothing, False)
            ' Only the first row is read, so the table serves as a single-record progress store.
            pRow = pCursor.NextRow


            ' Example: a NumLuClasses of 0 leaves both this command and ComHruReports disabled,
            ' while 7 enables both.
            lNumberOfLUClasses = pRow.Value(pRow.Fields.FindField("NumLuClasses"))

            ' Releasing the cursor right away frees its COM object instead of waiting for garbage
            ' collection.
            If Marshal.IsComObject(pCursor) Then Marshal.ReleaseComObject(pCursor)
            pCursor = Nothing
            pRow = Nothing
            pTable = Nothing
            pFeatureWorkspace = Nothing


            If lNumberOfLUClasses > 0 Then Return True
            Return False

        End Get
    End Property

    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            Return "Define HRUs"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "Define HRUs"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        '
        'Create new HRU definition form
        '
        frmHRUsForm = New frmHRUs()
        ' m_pApp comes from Extension.Startup; a new modal form is created on every click.
        frmHRUsForm.init(m_pApp)
        frmHRUsForm.ShowDialog()
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate

    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Return "Define HRUs"
        End Get
    End Property


End Class
