' Adds the Run SWAT command and makes its Enabled getter the place where shared project state is
' read. Each time ArcMap asks whether the command is enabled, the getter treats the application
' caption as a database file path. It then opens or reuses the shared OleDb connection to that
' file and reads the first row of the MasterProgress table. From that row it sets m_wsnSwatGDB,
' bSetup and bSwatRun, and it derives m_wsnProject and m_wsnTextInOut, which cmdManualCal,
' cmdSetDefaultSim, cmdReRunSwat and cmdReports rely on.
Imports System.Data
Imports System.Data.OleDb
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Scripting
Imports System.IO
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs

Namespace SWAT_RunSwat
<Guid("29C190A5-808B-4D2D-B259-091F8A00B7AD"), ClassInterface(ClassInterfaceType.None), ComClass("29C190A5-808B-4D2D-B259-091F8A00B7AD", "E5CC1967-C2E3-4D5D-9AC8-8A6BC45757EE", "E1D3B459-2D51-4721-BAAB-83C86AD0E018"), ProgId("SWAT_RunSWAT.cmdRunSwat")> Public Class cmdRunSwat
    Implements ESRI.ArcGIS.SystemUI.ICommand

    'Registration method for COM. This call will add an entry to the ESRI
    'MxCommands key, causing the command to be automatically loaded into 
    'ArcMap on startup.
    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    'Unregistration method for COM. This call will remove the command from the
    'ESRI MxCommands key, so that it is no longer loaded into ArcMap
    'on startup.
    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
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

            ' On every poll, the folder holding the add-in's own assembly, with a trailing
            ' backslash, is stored in strSWATAppPath.
            Dim asmRunSwat As Assembly = [Assembly].GetExecutingAssembly()
            Dim path As String = asmRunSwat.Location

            strSWATAppPath = System.IO.Path.GetDirectoryName(path) + "\"

            ' Cleared before the checks, so bSetup reads False when no database file is found;
            ' bSwatRun is not touched on that path and keeps its last value.
            bSetup = False

            Dim fsoSwat As Scripting.FileSystemObject
            fsoSwat = CreateObject("Scripting.FileSystemObject")

            ' The application caption is used directly as the database path. If no file exists
            ' there, the command is disabled and none of the project fields are updated.
            m_wsnOutGDB = m_pApp.Caption
            If fsoSwat.FileExists(m_wsnOutGDB) = False Then

                Enabled = False
            Else

                m_wsnProject = FileDir(m_wsnOutGDB)

                Dim cmData As OleDbCommand
                Dim ds As DataSet
                Dim DataAdapter As OleDbDataAdapter
                Dim dt As DataTable
                Dim blnIsShp As Boolean
                blnIsShp = False
                Dim strFcName As String
                strFcName = FileName(m_wsnOutGDB, blnIsShp)
                Dim cmdDataInput As String

                ' The connection is replaced only when there is none, it is not open, or it points
                ' at a different file, so repeated polls on the same project reuse one open
                ' connection.
                If cnSwatInput Is Nothing OrElse cnSwatInput.State <> ConnectionState.Open OrElse cnSwatInput.DataSource <> m_wsnOutGDB Then
                    If cnSwatInput IsNot Nothing Then cnSwatInput.Dispose()
                    cnSwatInput = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & m_wsnOutGDB)
                    cnSwatInput.Open()
                End If
                cmData = New OleDbCommand("SELECT * FROM MasterProgress;", cnSwatInput)
                cmData.CommandTimeout = 30

                DataAdapter = New OleDbDataAdapter
                DataAdapter.SelectCommand = cmData
                ds = New DataSet
                DataAdapter.Fill(ds, "tblMaster")
                dt = ds.Tables("tblMaster")

                ' Row 0 of MasterProgress is the progress record, so the table needs at least one
                ' row; its SwatGDB value becomes m_wsnSwatGDB.
                cmdDataInput = dt.Rows(0).Item("SwatGDB")
                m_wsnSwatGDB = cmdDataInput
                ' Input text files are always taken from the Default scenario: a project folder P
                ' gives P\Scenarios\Default\TxtInOut.
                m_wsnTextInOut = m_wsnProject & "\Scenarios\Default\TxtInOut"

                ' Only a stored value equal to 1 counts as done; 0 or any other value leaves the
                ' flag False. The same rule applies to DoneModelRun below.
                If dt.Rows(0).Item("DoneModelSetup") = 1 Then
                    bSetup = True
                Else
                    bSetup = False
                End If

                If dt.Rows(0).Item("DoneModelRun") = 1 Then
                    bSwatRun = True
                Else
                    bSwatRun = False
                End If

                ' Only setup completion gates this command; bSwatRun is recorded for cmdManualCal
                ' but does not affect this result.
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
        ' Each click builds a new frmRunSwat in the shared frmRunSwatForm variable and blocks
        ' until it closes.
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
