' Adds an ArcMap command that opens the shared selection dialog for point sources. Its Enabled
' getter also loads the project context that the other commands depend on. Each time Enabled is
' read, it takes the application caption as the project database path, opens that database and
' reads the first row of MasterProgress. From that row it fills the shared path fields and the
' bSetup flag, so the commands that test bSetup stay disabled until this getter has run against a
' project whose setup is done. m_pApp is not set here; in the shown code it is assigned by the
' OnCreate of cmdDatabases and of cmdSubbasinsData.
Imports SWAT_InputFileEdit.Module1
Imports SWAT_InputFileEdit.frmSelPtSrc
Imports System.Data.OleDb
Imports ESRI.ArcGIS.Geodatabase
Imports System.Reflection
Imports System.IO
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SystemUI
Imports SWAT_InputFileGen

Namespace SWAT_InputFileEdit

<ProgId("SWAT_InputFileEdit.cmdPointSource"), _
   ComClass("1A96D358-E18D-44E7-829B-8B839E58B931", "0FBC5DAD-69E8-492B-A988-E55F1D4C51B9", "680E45F7-5A93-45DE-BEF0-AE7F717C3823")> _
Public Class cmdPointSource
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Registers the class in the ArcMap command category at COM registration.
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

#Region "Overridden Class Methods"

    ''' <summary>
    ''' A command either create own form and show dialog
    ''' </summary>
    Public Sub OnClick() Implements ICommand.OnClick
        frmSelPtSrcForm = New frmSelPtSrc
        frmSelPtSrcForm.Text = "Select Point Source"
        frmSelPtSrcForm.mLabelText = "Select Point Source"
        ' mType "pp" selects point-source mode in frmSelPtSrc; cmdInlet uses the same form with
        ' "ppi".
        frmSelPtSrcForm.mType = "pp"
        frmSelPtSrcForm.ShowDialog()
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
    End Sub

    Public ReadOnly Property Bitmap() As Integer Implements ICommand.Bitmap
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ICommand.Caption
        Get
            Return "Point Source Discharges"
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ICommand.Category
        Get
            Return "SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ICommand.Checked
        Get
            Checked = False
        End Get
    End Property

    Public ReadOnly Property Enabled() As Boolean Implements ICommand.Enabled
        Get
            Dim assemblyObj As Assembly

            assemblyObj = Assembly.GetExecutingAssembly
            Dim fullAsmPath As String = assemblyObj.Location
            ' strSWATAppPath becomes the folder that holds this assembly, with a trailing
            ' backslash so file names can be appended directly.
            strSWATAppPath = Path.GetDirectoryName(fullAsmPath) & "\"

            Dim enumRows As ICursor
            Dim rowProject As IRow

            ' bSetup is cleared first, so an early return on a missing database leaves the gated
            ' commands disabled.
            bSetup = False

            Dim fso As Scripting.FileSystemObject = CreateObject("Scripting.FileSystemObject")

            m_wsnOutGDB = m_pApp.Caption '-- db file name captured via m_pApp.Caption
            If Not fso.FileExists(m_wsnOutGDB) Then Return False

            m_wsnProject = mSwatFunctions.FileDir(m_wsnOutGDB)

            Dim pWs As IFeatureWorkspace

            Dim strInFile As String = m_wsnOutGDB
            Dim isDir As Boolean = False
            Dim strRoot As String = mSwatFunctions.FileName(strInFile, isDir)

            pWs = openAccessWorkspace(m_wsnOutGDB)
            Dim pTable As ITable
            pTable = pWs.OpenTable("MasterProgress")
            enumRows = pTable.Search(Nothing, False)
            ' Only the first MasterProgress row is read; any further rows are ignored.
            rowProject = enumRows.NextRow
            Dim rasgdb As String = CStr(rowProject.Value(rowProject.Fields.FindField("RasterGDB")))
            ' RasterGDB is stored relative to the project folder. With m_wsnProject "C:\Proj" and
            ' RasterGDB "Raster", the result is "C:\Proj\Raster". SwatGDB, below, is used as
            ' stored, without the folder prefix.
            m_wsnRasGDB = m_wsnProject & "\" & rasgdb

            Dim subgis As String = CStr(rowProject.Value(rowProject.Fields.FindField("SwatGDB")))
            m_wsnSwatGDB = subgis
            m_wsnTextInOut = m_wsnProject & "\Scenarios\Default\TxtInOut"
            ' Only a DoneModelSetup value of 1 turns bSetup on; any other value leaves it False.
            If rowProject.Value(rowProject.Fields.FindField("DoneModelSetup")) = 1 Then bSetup = True Else bSetup = False

            ' The row and cursor are released, the other references cleared and a collection forced
            ' so the table and workspace wrappers can be released rather than held until later.
            Marshal.ReleaseComObject(rowProject) : Marshal.ReleaseComObject(enumRows)
            enumRows = Nothing : rowProject = Nothing : pTable = Nothing : pWs = Nothing : GC.Collect()

            ' The result is the freshly read bSetup, so this button agrees with the commands gated
            ' on bSetup.
            If bSetup = True Then
                Enabled = True
            Else
                Enabled = False
            End If

        End Get
    End Property

    Public ReadOnly Property HelpContextID() As Integer Implements ICommand.HelpContextID
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ICommand.HelpFile
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Message() As String Implements ICommand.Message
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ICommand.Name
        Get
            Return "Point Source Discharges"
        End Get
    End Property

    Public ReadOnly Property Tooltip() As String Implements ICommand.Tooltip
        Get
            Return Nothing
        End Get
    End Property

#End Region

End Class
End Namespace
