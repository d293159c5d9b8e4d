' Opens the Run SWAT dialog as an ArcGIS command, and its Enabled getter also loads project state
' the other SWAT commands depend on. Each poll treats the application caption as the path of the
' project's Access database and keeps one shared OLE DB connection to it. It then reads the first
' MasterProgress row and sets the project folder, the SWAT database name, the default TxtInOut
' path and the bSetup and bSwatRun flags. cmdSetDefaultSim, cmdReRunSwat and cmdReports read those
' shared values, so they see a project only after this getter has run.
Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports System.Runtime.InteropServices

Namespace SWAT_RunSwat
<ComClass(cmdRunSwat.ClassId, cmdRunSwat.InterfaceId, cmdRunSwat.EventsId), _
 ProgId("SWAT_RunSWAT.cmdRunSwat")> _
Public Class cmdRunSwat
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "29C190A5-808B-4D2D-B259-091F8A00B7AD"
    Public Const InterfaceId As String = "E5CC1967-C2E3-4D5D-9AC8-8A6BC45757EE"
    Public Const EventsId As String = "E1D3B459-2D51-4721-BAAB-83C86AD0E018"
#End Region

    Public Sub New()
        MyBase.New()
    End Sub


#Region "Component Category Registration"

    ''' <summary>
    ''' Registration hook; MxCommands.Register adds the class to the ArcMap commands category, and
    ''' Unreg below removes it.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)

        MxCommands.Register(regKey)

    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)

        MxCommands.Unregister(regKey)

    End Sub

#End Region

    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Caption = "Run SWAT"
        End Get
    End Property
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Category = "SWAT Tools"
        End Get
    End Property


    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property

    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            Dim MyAssembly As Reflection.Assembly
            Dim assemblyPath As String
            Dim cmd As OleDb.OleDbCommand
            Dim da As OleDb.OleDbDataAdapter
            Dim ds As DataSet
            Dim FSO As Scripting.FileSystemObject
            Dim TempFile As String

            'Get path of application
            MyAssembly = System.Reflection.Assembly.GetExecutingAssembly
            ' strSWATAppPath, set just below, is the folder holding this assembly plus a trailing
            ' backslash. For example, C:\Tools\SWAT_RunSwat.dll gives C:\Tools\.
            assemblyPath = MyAssembly.Location
            'Set application path
            strSWATAppPath = System.IO.Path.GetDirectoryName(assemblyPath) & "\"
            '
            bSetup = False

            'Create FileSystemObject
            FSO = CreateObject("Scripting.FileSystemObject")

            ' The host window caption is taken as the full path of the project database. If no
            ' file exists at that path, the command is disabled, and bSetup has already been reset
            ' to False.
            m_wsnOutGDB = m_pApp.Caption
            'Need to know if a project is open
            If Not FSO.FileExists(m_wsnOutGDB) Then
                Enabled = False
            Else
                ' m_wsnProject, produced by FileDir, is the root that the other commands append
                ' \Scenarios\ to.
                m_wsnProject = FileDir(m_wsnOutGDB)

                'Get Msdb name
                TempFile = FileName(m_wsnOutGDB, False)

                'create connection object for geodatabases; the open one is kept while it is on this database
                If cnSwatInput Is Nothing OrElse cnSwatInput.State <> ConnectionState.Open OrElse cnSwatInput.DataSource <> m_wsnOutGDB Then
                    ' The connection is replaced only when it is missing, closed or pointing at
                    ' another file. The old one is disposed first so it is closed before the new
                    ' one opens.
                    If cnSwatInput IsNot Nothing Then cnSwatInput.Dispose()
                    ' Jet 4.0 is the OLE DB provider for Access .mdb files and is available only
                    ' to 32-bit processes.
                    cnSwatInput = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & m_wsnOutGDB)

                    cnSwatInput.Open()
                End If

                ' Reads the whole MasterProgress table but uses only its first row; an empty table
                ' makes Rows(0) throw.
                cmd = New OleDb.OleDbCommand("SELECT * FROM MasterProgress;", cnSwatInput)

                cmd.CommandTimeout = 30
                da = New OleDb.OleDbDataAdapter
                da.SelectCommand = cmd
                ds = New DataSet()
                da.Fill(ds, "tblMaster")
                Dim sn As System.Data.DataTable = ds.Tables("tblMaster")
                m_wsnSwatGDB = sn.Rows(0).Item("SwatGDB")
                ' Whatever other scenarios exist, this shared TxtInOut path always points at the
                ' Default scenario.
                m_wsnTextInOut = m_wsnProject & "\Scenarios\Default\TxtInOut"
                'Check to see if model has been setup
                If sn.Rows(0).Item("DoneModelSetup") = 1 Then
                    ' With Option Strict Off, the field is compared late-bound. A stored 1 sets
                    ' bSetup and any other value clears it, and this flag alone decides Enabled
                    ' here and in cmdSetDefaultSim.
                    bSetup = True
                Else
                    bSetup = False
                End If

                'Check to see if model has been Run
                If sn.Rows(0).Item("DoneModelRun") = 1 Then
                    ' bSwatRun records DoneModelRun for other commands; it does not affect this
                    ' command's Enabled.
                    bSwatRun = True
                Else
                    bSwatRun = False
                End If

                'It is ok to set Up SWAT Model
                If bSetup = True Then
                    Enabled = True
                Else
                    Enabled = False
                End If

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
            Name = "Run Swat"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' A new modal form is created per click; ShowDialog blocks until it closes.
        frmRunSwatForm = New frmRunSwat
        frmRunSwatForm.ShowDialog()
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' The stored application object supplies the caption that Enabled reads as the database
        ' path.
        m_pApp = hook
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property
End Class
End Namespace
