Imports System.Data.OleDb
Imports System.IO.File
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Geodatabase
Imports SWAT_InputFileGen.mSwatFunctions
Namespace SWAT_InputFileEdit
''' <summary>
''' Registers a toolbar command that opens the point source selection form and reloads project state
''' from the project database each time the framework asks whether it is enabled. Enabled takes the
''' database path from the caption of the shared m_pApp, which this class never sets. It then reads
''' the first MasterProgress row and fills the shared project, raster, SWAT and text folder paths
''' along with the bSetup flag. The reservoir, subbasin, rewrite and water quality commands only
''' read bSetup in their Enabled getters, so they follow what this getter last found.
''' </summary>
<ComClass("1A96D358-E18D-44E7-829B-8B839E58B931", "0FBC5DAD-69E8-492B-A988-E55F1D4C51B9", "680E45F7-5A93-45DE-BEF0-AE7F717C3823")> _
<ProgId("SWAT_InputFileEdit.cmdPointSource")> _
Public Class cmdPointSource
    Implements ICommand

#Region "Component Category Registration"
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ' Puts the class in the application's command category during COM registration, and Unreg
        ' takes it out.
        MxCommands.Register(regKey)

    End Sub
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

    Public Sub New()
    End Sub

    Public ReadOnly Property Bitmap As Integer Implements ICommand.Bitmap
        Get

        End Get
    End Property

    Public ReadOnly Property Caption As String Implements ICommand.Caption
        Get
            Return "Point Source Discharges"
        End Get
    End Property

    Public ReadOnly Property Category As String Implements ICommand.Category
        Get
            Return "SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked As Boolean Implements ICommand.Checked
        Get

        End Get
    End Property

    Public ReadOnly Property Name As String Implements ICommand.Name
        Get
            Return "Point Source Discharges"
        End Get
    End Property

    Public ReadOnly Property Enabled As Boolean Implements ICommand.Enabled
        Get

            'Sets up the function in a way that the Arcview Dll version can access it directly.
            Dim appAssem As Assembly, appLocation As String
            appAssem = System.Reflection.Assembly.GetExecutingAssembly()
            appLocation = appAssem.Location
            ' The trailing backslash is kept, so an assembly at C:\Tools\x.dll gives "C:\Tools\".
            strSWATAppPath = System.IO.Path.GetDirectoryName(appLocation) & "\"

            Dim FileSys As Scripting.FileSystemObject

            ' Cleared before any check, so a missing database also disables every command gated on
            ' bSetup.
            bSetup = False

            FileSys = CreateObject("Scripting.FileSystemObject")

            ' m_pApp must already be set, as cmdSubbasinsData.OnCreate does, and its caption is
            ' used as the database file path.
            m_wsnOutGDB = m_pApp.Caption
            If FileSys.FileExists(m_wsnOutGDB) = False Then
                Return False
            End If

            m_wsnProject = FileDir(m_wsnOutGDB)

            Dim justGDB As String = FileName(m_wsnOutGDB, False)

            Dim pWs As IFeatureWorkspace
            pWs = openAccessWorkspace(m_wsnOutGDB)

            'Get rasterGDB from Master Progress table in outputFGDB.
            Dim pTblProg As ITable
            pTblProg = pWs.OpenTable("MasterProgress")

            Dim pCur As ICursor
            pCur = pTblProg.Search(Nothing, False)
            Dim pRowProg As IRow
            ' An empty MasterProgress table leaves pRowProg as Nothing, and the field reads below
            ' then throw.
            pRowProg = pCur.NextRow

            Dim RasterGDB As String = CStr(pRowProg.Value(pRowProg.Fields.FindField("RasterGDB")))
            ' RasterGDB is joined under the project folder, while SwatGDB is used as stored, so
            ' project C:\P with RasterGDB R gives C:\P\R.
            m_wsnRasGDB = m_wsnProject & "\" & RasterGDB
            Dim SwatGDB As String = CStr(pRowProg.Value(pRowProg.Fields.FindField("SwatGDB")))
            m_wsnSwatGDB = SwatGDB

            ' For project C:\P this gives C:\P\Scenarios\Default\TxtInOut.
            m_wsnTextInOut = m_wsnProject & "\Scenarios\Default\TxtInOut"

            ' Any DoneModelSetup value other than 1 counts as incomplete setup.
            If pRowProg.Value(pRowProg.Fields.FindField("DoneModelSetup")) = 1 Then
                bSetup = True
            Else
                bSetup = False

            End If
            ' The framework polls Enabled repeatedly, so the row and cursor are released and a
            ' collection is forced to free the table and workspace wrappers before the next poll.
            Marshal.ReleaseComObject(pRowProg)
            Marshal.ReleaseComObject(pCur)
            pCur = Nothing
            pRowProg = Nothing
            pTblProg = Nothing
            pWs = Nothing
            GC.Collect()

            If bSetup = True Then
                Return True
            Else
                Return False
            End If

        End Get
    End Property

    Public ReadOnly Property HelpContextID As Integer Implements ICommand.HelpContextID
        Get

        End Get
    End Property

    Public ReadOnly Property HelpFile As String Implements ICommand.HelpFile
        Get

        End Get
    End Property

    Public ReadOnly Property Message As String Implements ICommand.Message
        Get

        End Get
    End Property

    Public Sub OnClick() Implements ICommand.OnClick

        frmSelPtSrcForm = New frmSelPtSrc
        frmSelPtSrcForm.Text = "Select Point Source"
        frmSelPtSrcForm.mLabelText = "Select Point Source"
        ' mType is set before ShowDialog, which blocks until the form closes, and the form stays
        ' in the shared frmSelPtSrcForm.
        frmSelPtSrcForm.mType = "pp"
        frmSelPtSrcForm.ShowDialog()

    End Sub

    ''' <summary>
    ''' No hook is kept here, so Enabled relies on another command having set m_pApp.
    ''' </summary>
    Public Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate

    End Sub

    Public ReadOnly Property Tooltip As String Implements ICommand.Tooltip
        Get

        End Get
    End Property

End Class
End Namespace
