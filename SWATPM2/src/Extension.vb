' Acts as the ArcMap extension for a SWAT project: it registers itself so ArcMap loads it, and it
' keeps the host application in the shared gxdic dictionary. It saves eight project settings into
' the map document through IPersistVariant and reads them back on load. Startup must run before
' Load, because Load empties and refills the gxdic that Startup creates. When a saved project
' names an output geodatabase, Load opens that Access database and adds any missing MasterProgress
' columns. It then refuses projects whose version starts with "2009" and checks that the SWAT
' parameter database named in MasterProgress exists.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework

Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices

Imports System.Data.ODBC
Imports OleDb

<ComClass("F3E7388B-5E07-4878-9C90-05C94FEB0261", "CEABD626-354F-415C-866D-B5A5D368CD47", "89E02A89-38EF-48FD-A2A4-371D8A8A81F8")> <System.Runtime.InteropServices.ProgIdAttribute("SWAT_PM2.Extension")> Partial Public Class Extension
    Implements ESRI.ArcGIS.esriSystem.IExtension
    Implements ESRI.ArcGIS.esriSystem.IExtensionConfig
    Implements ESRI.ArcGIS.esriSystem.IPersistVariant

    ''' <summary>
    ''' Used as the title of every message box this class shows.
    ''' </summary>
    Const c_sModuleFileName As String = "SWAT PM"
    Private m_ipApp As IApplication
    Private m_ipMxDoc As IMxDocument
    ''' <summary>
    ''' Reported to and set by ArcMap through IExtensionConfig.State; it starts as enabled in
    ''' Class_Initialize_Renamed and is set to enabled again in Startup.
    ''' </summary>
    Private m_state As esriExtensionState
    Private m_bDirty As Boolean
    Private m_bLoadedSettings As Boolean
    ''' <summary>
    ''' Window handle handed to every HandleError call in this class.
    ''' </summary>
    Private m_ParentHWND As Integer

    ''' <summary>
    ''' Runs from New, so the extension reports itself enabled even before ArcMap calls Startup.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        On Error GoTo ErrorHandler
        m_bDirty = False
        m_bLoadedSettings = False
        m_state = esriExtensionState.esriESEnabled
        Exit Sub
ErrorHandler:
        Call HandleError(True, "Class_Initialize " & "ArcSWAT " & GetErrorLineNumberString(Erl()), Err.Number, Err.Source, Err.Description, LOG_LEVELS.FATAL, m_ParentHWND, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' Adds the class to ArcMap's extension component category during COM registration, which is
    ''' what makes ArcMap load it.
    ''' </summary>
    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxExtension.Register(regKey)
    End Sub


    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxExtension.Unregister(regKey)
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        On Error GoTo ErrorHandler
        Exit Sub
ErrorHandler:
        Call HandleError(True, "Class_Terminate " & "ArcSWAT " & GetErrorLineNumberString(Erl()), Err.Number, Err.Source, Err.Description, LOG_LEVELS.FATAL, m_ParentHWND, 0, 0, 0)
    End Sub

    Public ReadOnly Property IExtension_Name() As String Implements ESRI.ArcGIS.esriSystem.IExtension.Name
        Get
            On Error GoTo ErrorHandler
            IExtension_Name = "SWAT Project manager"
            Exit Property
ErrorHandler:
            Call HandleError(True, "IExtension_Name " & "ArcSWAT " & GetErrorLineNumberString(Erl()), Err.Number, Err.Source, Err.Description, LOG_LEVELS.FATAL, m_ParentHWND, 0, 0, 0)
        End Get
    End Property

    Public ReadOnly Property IExtensionConfig_Description() As String Implements ESRI.ArcGIS.esriSystem.IExtensionConfig.Description
        Get
            On Error GoTo ErrorHandler
            IExtensionConfig_Description = "This extension prepares GIS data for running the SWAT model" & vbCr & "or other environmental modelling software."
            Exit Property
ErrorHandler:
            Call HandleError(True, "IExtensionConfig_Description " & "ArcSWAT " & GetErrorLineNumberString(Erl()), Err.Number, Err.Source, Err.Description, LOG_LEVELS.FATAL, m_ParentHWND, 0, 0, 0)
        End Get
    End Property

    Public ReadOnly Property IExtensionConfig_ProductName() As String Implements ESRI.ArcGIS.esriSystem.IExtensionConfig.ProductName
        Get
            On Error GoTo ErrorHandler
            IExtensionConfig_ProductName = "SWAT Project Manager"
            Exit Property
ErrorHandler:
            Call HandleError(True, "IExtensionConfig_ProductName " & "ArcSWAT " & GetErrorLineNumberString(Erl()), Err.Number, Err.Source, Err.Description, LOG_LEVELS.FATAL, m_ParentHWND, 0, 0, 0)
        End Get
    End Property

    ''' <summary>
    ''' ArcMap reads and writes this value to turn the extension on or off; it is stored as given,
    ''' with no checks.
    ''' </summary>
    Public Property IExtensionConfig_State() As esriExtensionState Implements ESRI.ArcGIS.esriSystem.IExtensionConfig.State
        Get
            On Error GoTo ErrorHandler
            IExtensionConfig_State = m_state
            Exit Property
ErrorHandler:
            Call HandleError(True, "IExtensionConfig_State " & "ArcSWAT " & GetErrorLineNumberString(Erl()), Err.Number, Err.Source, Err.Description, LOG_LEVELS.FATAL, m_ParentHWND, 0, 0, 0)
        End Get
        Set(ByVal Value As esriExtensionState)
            On Error GoTo ErrorHandler
            m_state = Value
            Exit Property
ErrorHandler:
            Call HandleError(True, "IExtensionConfig_State " & "ArcSWAT " & GetErrorLineNumberString(Erl()), Err.Number, Err.Source, Err.Description, LOG_LEVELS.FATAL, m_ParentHWND, 0, 0, 0)
        End Set
    End Property

    ''' <summary>
    ''' Gives ArcMap the identifier that ties the data saved in the document stream to this class.
    ''' </summary>
    Public ReadOnly Property ID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.esriSystem.IPersistVariant.ID
        Get
            On Error GoTo ErrorHandler
            Dim pID As New UID
            pID.Value = "SWAT_PM2.extension"
            ID = pID
            Exit Property
ErrorHandler:
            Call HandleError(True, "IPersistVariant_ID " & "ArcSWAT " & GetErrorLineNumberString(Erl()), Err.Number, Err.Source, Err.Description, LOG_LEVELS.FATAL, m_ParentHWND, 0, 0, 0)
        End Get
    End Property

    ''' <summary>
    ''' Records the folder of the running assembly, both in strSWATAppPath and in the per-user
    ''' registry value SwatAppPath, then keeps the application and its document. It also creates a
    ''' new gxdic that holds the application under ePST_CurProc.
    ''' </summary>
    Public Sub IExtension_Startup(ByRef initializationData As Object) Implements ESRI.ArcGIS.esriSystem.IExtension.Startup
        On Error GoTo ErrorHandler
        Dim asmExecuting As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim thePath1 As String = asmExecuting.Location
        ' The trailing backslash lets callers append a file name directly; an assembly at
        ' C:\Tools\SWAT\a.dll gives C:\Tools\SWAT\.
        strSWATAppPath = System.IO.Path.GetDirectoryName(thePath1) & "\"
        'set the SWAT app folder in the registry - it is used by various other SWAT processes
        System.Windows.Forms.Application.UserAppDataRegistry.SetValue("SwatAppPath", strSWATAppPath)

        m_ipApp = initializationData
        m_state = esriExtensionState.esriESEnabled
        m_ipMxDoc = m_ipApp.Document
        ' Makes the saved map document store its data sources as paths relative to the document.
        m_ipMxDoc.RelativePaths = True
        gxdic = New Scripting.Dictionary
        gxdic.Add(mshPersist.ePST_CurProc, m_ipApp)

        Exit Sub
ErrorHandler:
        Call HandleError(True, "IExtension_Startup " & "ArcSWAT " & GetErrorLineNumberString(Erl()), Err.Number, Err.Source, Err.Description, LOG_LEVELS.FATAL, m_ParentHWND, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' Drops the application and document references, then calls WriteProjectKey with an empty
    ''' string, whereas Load passes the project database path.
    ''' </summary>
    Public Sub IExtension_Shutdown() Implements ESRI.ArcGIS.esriSystem.IExtension.Shutdown
        On Error GoTo ErrorHandler
        m_ipApp = Nothing
        m_ipMxDoc = Nothing
        Dim strTemp As String = ""
        Call WriteProjectKey(strTemp)
        ' Forces a collection so the released references can be finalised now rather than later.
        GC.Collect()         'Empty the garbage collector
        Exit Sub
ErrorHandler:
        Call HandleError(True, "IExtension_Shutdown " & "ArcSWAT " & GetErrorLineNumberString(Erl()), Err.Number, Err.Source, Err.Description, LOG_LEVELS.FATAL, m_ParentHWND, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' Rebuilds gxdic from the document stream. If an output geodatabase name was saved, it also
    ''' derives the project database path from the last template, sets the window caption, upgrades
    ''' the MasterProgress table and checks the parameter database. Any exception in that part shows
    ''' a message box, and Load goes on.
    ''' </summary>
    Public Sub IPersistVariant_Load(ByVal Stream As ESRI.ArcGIS.esriSystem.IVariantStream) Implements ESRI.ArcGIS.esriSystem.IPersistVariant.Load
        Dim fs3 As Scripting.FileSystemObject
        Dim strSWAT2005GDB As String
        Dim fs As Scripting.FileSystemObject
        Dim ipTemplates As Framework.ITemplates
        Dim strTemplate As String
        Dim rs4 As DataTable
        fs3 = New Scripting.FileSystemObject

        ' Empty the gxdic dictionary, if not already empty
        gxdic.RemoveAll()
        ' RemoveAll also drops the application entry, so it is added back. Because the dictionary
        ' is emptied first, adding the eight keys below cannot fail on a duplicate key. The eight
        ' Stream.Read calls must come in the same order as the Stream.Write calls in
        ' IPersistVariant_Save.
        gxdic.Add(mshPersist.ePST_CurProc, m_ipApp)

        ' ========= Preperation of communication with VB6-functions =================================
        gxdic.Add(mshPersist.ePST_txtOpenpath, Stream.Read())
        gxdic.Add(mshPersist.ePST_txtOutGDB, Stream.Read())
        gxdic.Add(mshPersist.ePST_cboFtrDSN, Stream.Read())
        gxdic.Add(mshPersist.ePST_txtSWATGDB, Stream.Read())
        gxdic.Add(mshPersist.ePST_dirSDEWS, Stream.Read())
        gxdic.Add(mshPersist.ePST_dirGrid, Stream.Read())
        gxdic.Add(mshPersist.ePST_dirText, Stream.Read())
        gxdic.Add(mshPersist.ePST_dirTextInOut, Stream.Read())

        '=========================================================================================

        Try
            ' Only a project with a saved output geodatabase name goes through the database steps;
            ' otherwise only the dictionary is filled.
            If gxdic.Item(mshPersist.ePST_txtOutGDB) <> "" Then
                ipTemplates = m_ipApp.Templates
                ' Takes the last entry of the application's template list. The saved open path is
                ' replaced with the folder that FileDir gives for it.
                strTemplate = ipTemplates.Item(ipTemplates.Count - 1)
                Call saveVariantToDictionary(gxdic, mshPersist.ePST_txtOpenpath, FileDir(strTemplate))

                ' With an open path of C:\Work and a geodatabase name of Proj1, the caption
                ' becomes C:\Work\Proj1.mdb, and that caption is also the database path used
                ' below.
                m_ipApp.Caption = gxdic.Item(mshPersist.ePST_txtOpenpath) + "\" + gxdic.Item(mshPersist.ePST_txtOutGDB) + ".mdb"

                Call WriteProjectKey(m_ipApp.Caption)

                fs = CreateObject("Scripting.FileSystemObject")
                m_wsnOutGDB = m_ipApp.Caption
                Dim DoneModelSetup As Integer = 0
                Dim intMgt1Check As Integer = 0
                ' The Jet 4.0 provider opens the project's Access database; the connection is kept
                ' in the shared cnSwatInput.
                cnSwatInput = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & m_wsnOutGDB)
                cnSwatInput.Open()

                Dim cmdGetVcurr As OleDbCommand = New OleDbCommand("SELECT * FROM MasterProgress;", cnSwatInput)
                Dim daGetVcurr As OleDbDataAdapter = New OleDbDataAdapter()
                daGetVcurr.SelectCommand = cmdGetVcurr
                rs4 = New DataTable
                daGetVcurr.Fill(rs4)
                ' For an older project database, this adds both version columns as 12-character
                ' text and sets them to 'Unknown' in every row. It then reloads the table so the
                ' checks and reads below see the new columns.
                If rs4.Columns.Contains("ArcSWAT_V_Create") = False Then
                    cmdGetVcurr = New OleDbCommand("ALTER TABLE MasterProgress ADD COLUMN ArcSWAT_V_Create Text(12);", cnSwatInput)
                    cmdGetVcurr.CommandTimeout = 30
                    cmdGetVcurr.ExecuteNonQuery()           'running the update query
                    cmdGetVcurr = New OleDbCommand("ALTER TABLE MasterProgress ADD COLUMN ArcSWAT_V_Curr Text(12);", cnSwatInput)
                    cmdGetVcurr.CommandTimeout = 30
                    cmdGetVcurr.ExecuteNonQuery()           'running the update query
                    cmdGetVcurr = New OleDbCommand("UPDATE MasterProgress SET ArcSWAT_V_Create = 'Unknown';", cnSwatInput)
                    cmdGetVcurr.CommandTimeout = 30
                    cmdGetVcurr.ExecuteNonQuery()           'running the update query
                    cmdGetVcurr = New OleDbCommand("UPDATE MasterProgress SET ArcSWAT_V_Curr = 'Unknown';", cnSwatInput)
                    cmdGetVcurr.CommandTimeout = 30
                    cmdGetVcurr.ExecuteNonQuery()           'running the update query

                    cmdGetVcurr = New OleDbCommand("SELECT * FROM MasterProgress;", cnSwatInput)
                    daGetVcurr = New OleDbDataAdapter()
                    daGetVcurr.SelectCommand = cmdGetVcurr
                    rs4 = New DataTable
                    daGetVcurr.Fill(rs4)
                End If

                ' Same upgrade pattern for DoneModelRun: add it as an integer, set it to 0 in
                ' every row, and reload.
                If rs4.Columns.Contains("DoneModelRun") = False Then
                    cmdGetVcurr = New OleDbCommand("ALTER TABLE MasterProgress ADD COLUMN DoneModelRun Integer;", cnSwatInput)
                    cmdGetVcurr.CommandTimeout = 30
                    cmdGetVcurr.ExecuteNonQuery()           'running the update query
                    cmdGetVcurr = New OleDbCommand("UPDATE MasterProgress SET DoneModelRun = 0;", cnSwatInput)
                    cmdGetVcurr.CommandTimeout = 30
                    cmdGetVcurr.ExecuteNonQuery()           'running the update query

                    cmdGetVcurr = New OleDbCommand("SELECT * FROM MasterProgress;", cnSwatInput)
                    daGetVcurr = New OleDbDataAdapter()
                    daGetVcurr.SelectCommand = cmdGetVcurr
                    rs4 = New DataTable
                    daGetVcurr.Fill(rs4)
                End If

                ' Only the first row of MasterProgress is read; if the table is empty, Rows(0)
                ' raises and the Catch below reports it.
                strArcSWAT_V_Curr = rs4.Rows(0).Item("ArcSWAT_V_Curr")

                DoneModelSetup = rs4.Rows(0).Item("DoneModelSetup")
                ' Only the presence of the MGT1_Checked column is tested here; its value is not
                ' read.
                If rs4.Columns.Contains("MGT1_Checked") = False Then
                    intMgt1Check = 0
                Else
                    intMgt1Check = 1            ' This is only to test if the update to ArcSWAT 2012.10_6.27 is possible.
                End If

                ' A current version whose first four characters are "2009" ends the session: the
                ' connection is closed and ArcMap is shut down before the parameter database is
                ' checked.
                If Left(strArcSWAT_V_Curr, 4) = "2009" Then
                    MsgBox("ArcSWAT 2012.10_7.26 is not currently compatible with older ArcSWAT 2009 projects.", MsgBoxStyle.Information, c_sModuleFileName)
                    cnSwatInput.Close()
                    m_ipApp.Shutdown()
                    Exit Sub
                End If

                ' SwatGDB holds the full path of the SWAT parameter database used with this
                ' project.
                strSWAT2005GDB = rs4.Rows(0).Item("SwatGDB")

                ' If the file is missing, the user is told and ArcMap is shut down. If it exists,
                ' it is opened and closed at once only to prove it can be opened; a failure lands
                ' in the Catch.
                If fs.FileExists(strSWAT2005GDB) = False Then
                    MsgBox("The SWAT2005.mdb/SWAT2009.mdb/SWAT2012.mdb database specified in your MasterProgress table does not exists. Please correct and try again.", MsgBoxStyle.Information, c_sModuleFileName)
                    m_ipApp.Shutdown()
                Else
                    cnSwatParam = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strSWAT2005GDB)
                    cnSwatParam.Open()
                    cnSwatParam.Close()
                End If
                cnSwatInput.Close()
            End If
        Catch ex As Exception
            ' Shows the error, then closes whichever connections are still open, so a failed load
            ' does not leave the database files held.
            MsgBox("Error: " & ex.Message, MsgBoxStyle.Information, c_sModuleFileName)
            If cnSwatInput.State = ConnectionState.Open Then cnSwatInput.Close()
            If cnSwatParam.State = ConnectionState.Open Then cnSwatParam.Close()
        End Try

        Dim strVariant As String

        strVariant = "Project fullpathname = " + gxdic.Item(mshPersist.ePST_txtOpenpath) + vbNewLine + _
                     "Geodatabase name for featureclass = " + gxdic.Item(mshPersist.ePST_txtOutGDB) + vbNewLine + _
                     "SWAT Geodatabase name = " + gxdic.Item(mshPersist.ePST_cboFtrDSN) + vbNewLine + _
                     "Geodatabase fullpath name for featureclass = " + gxdic.Item(mshPersist.ePST_txtSWATGDB) + vbNewLine + _
                     "Geodatabase fullpath name for rasterdataset = " + gxdic.Item(mshPersist.ePST_dirSDEWS) + vbNewLine + _
                     "Grid fullpath name = " + gxdic.Item(mshPersist.ePST_dirGrid) + vbNewLine + _
                     "Text directory = " + gxdic.Item(mshPersist.ePST_dirText) + vbNewLine + _
                     "TextInOut directory = " + gxdic.Item(mshPersist.ePST_dirTextInOut)
    End Sub


    ''' <summary>
    ''' Writes the eight gxdic settings in the fixed order that IPersistVariant_Load reads them;
    ''' changing the order or the count here without changing Load shifts every value read back.
    ''' Errors go to ErrHandler instead of HandleError.
    ''' </summary>
    Public Sub IPersistVariant_Save(ByVal Stream As ESRI.ArcGIS.esriSystem.IVariantStream) Implements ESRI.ArcGIS.esriSystem.IPersistVariant.Save
        On Error GoTo ErrorHandler

        Stream.Write(gxdic.Item(mshPersist.ePST_txtOpenpath))
        Stream.Write(gxdic.Item(mshPersist.ePST_txtOutGDB))
        Stream.Write(gxdic.Item(mshPersist.ePST_cboFtrDSN))
        Stream.Write(gxdic.Item(mshPersist.ePST_txtSWATGDB))
        Stream.Write(gxdic.Item(mshPersist.ePST_dirSDEWS))
        Stream.Write(gxdic.Item(mshPersist.ePST_dirGrid))
        Stream.Write(gxdic.Item(mshPersist.ePST_dirText))

        Stream.Write(gxdic.Item(mshPersist.ePST_dirTextInOut))
        Exit Sub

ErrorHandler:
        Call ErrHandler(Err.Number, Err.Description, "clsSWAT2003wsdExt.cls", "IPersistantVariable_Save", "")

    End Sub

End Class
