' Exposes the main SWAT run as an ArcGIS command, and through its Enabled poll loads the project
' state that the other SWAT commands rely on. Each poll reads the SWAT install path from the
' per-user registry and treats the application caption as the path to the project's Access
' database. It then derives m_wsnProject from that path and reads the first row of the
' MasterProgress table to learn the SWAT geodatabase name and whether model setup has finished.
' The button is enabled only when that database file exists and DoneModelSetup equals 1; OnClick
' opens the run form modally.
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Utility.CATIDs
Imports System.Runtime.InteropServices
Imports System.Math
Imports Scripting
Imports System.Data
Namespace SWAT_RunSwat
<ComClass("29C190A5-808B-4D2D-B259-091F8A00B7AD", "E5CC1967-C2E3-4D5D-9AC8-8A6BC45757EE", "E1D3B459-2D51-4721-BAAB-83C86AD0E018"), _
 ProgId("SWAT_RunSWAT.cmdRunSwat")> _
Public Class cmdRunSwat
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "COM Registration Function(s)"
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ' Required for ArcGIS Component Category Registrar support
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ' Required for ArcGIS Component Category Registrar support
        MxCommands.Unregister(regKey)
    End Sub
#End Region

    Public Sub New()

    End Sub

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
            ' Runs on every poll before any other check, so the SwatAppPath value must exist under
            ' the user's application data registry key.
            strSWATAppPath = System.Windows.Forms.Application.UserAppDataRegistry.GetValue("SwatAppPath").ToString
            'Check for project outdet
            bSetup = False
            Dim fso As FileSystemObject = CreateObject("Scripting.FileSystemObject")

            ' m_pApp is the hook stored by OnCreate, so that call has to come first. Its Caption
            ' is used as the full path of the project database.
            m_wsnOutGDB = m_pApp.Caption
            ' When the caption is not an existing file, the poll stops here and leaves
            ' m_wsnProject and the connection as they were.
            If Not fso.FileExists(m_wsnOutGDB) Then
                Enabled = False
                Exit Property
            End If
            ' cmdAutoCal, cmdReRunSwat and cmdReports build their Scenarios paths from
            ' m_wsnProject, so they stay disabled until this line has run once.
            m_wsnProject = FileDir(m_wsnOutGDB)

            Dim strInputWorkspaceName As String = FileName(m_wsnOutGDB, False)
            ' The Jet 4.0 provider means the database is an Access .mdb file. The connection is
            ' kept in cnSwatInput and left open; a later poll reuses it while it is open on this database.
            If cnSwatInput Is Nothing OrElse cnSwatInput.State <> ConnectionState.Open OrElse cnSwatInput.DataSource <> m_wsnOutGDB Then
                If cnSwatInput IsNot Nothing Then cnSwatInput.Dispose()
                cnSwatInput = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & m_wsnOutGDB)
                cnSwatInput.Open()
            End If
            ' The whole table is read into a fresh DataSet on every poll. Only its first row is
            ' used, so MasterProgress needs at least one row.
            Dim cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand("SELECT * FROM MasterProgress;", cnSwatInput)
            cmd.CommandTimeout = 30
            Dim da As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter()
            da.SelectCommand = cmd
            Dim dsSwatData As DataSet = New DataSet
            da.Fill(dsSwatData, "tblMaster")

            Dim recMaster As DataTable
            recMaster = dsSwatData.Tables("tblMaster")

            Dim pVal As String = CStr(recMaster.Rows(0)("SwatGDB"))
            m_wsnSwatGDB = pVal
            ' m_wsnTextInOut always points at the Default scenario's TxtInOut folder under the
            ' project, whatever other scenarios exist.
            m_wsnTextInOut = m_wsnProject & "\Scenarios\Default" & "\" & "TxtInOut"
            ' A DoneModelSetup value of 1 sets bSetup and enables the button; 0, or any other
            ' value, disables it.
            If (recMaster.Rows(0)("DoneModelSetup") = 1) Then
                bSetup = True
            Else
                bSetup = False
            End If

            If bSetup = True Then
                Enabled = True
            Else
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
            Name = "Run Swat"
        End Get
    End Property
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick

        ' A new run form is created on each click and held in frmRunSwatForm; ShowDialog returns
        ' only when the form closes.
        frmRunSwatForm = New frmRunSwat
        frmRunSwatForm.ShowDialog()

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
