' Adds the Point Source Discharges command, whose Enabled getter also refreshes project state used
' by the other SWAT Tools commands. On each evaluation it rebuilds the application path from the
' executing assembly and treats the application caption as the project database path. It then
' reads the first MasterProgress row and fills the shared project, raster, SWAT database and
' TxtInOut paths. It also sets the bSetup flag that the other commands' Enabled checks read.
' OnCreate must already have stored the hook in m_pApp.
Imports System.IO
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SystemUI
Imports SWAT_InputFileGen.mSwatFunctions
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase

Namespace SWAT_InputFileEdit
<ProgId("SWAT_InputFileEdit.cmdPointSource"), _
 ComClass("1A96D358-E18D-44E7-829B-8B839E58B931", "0FBC5DAD-69E8-492B-A988-E55F1D4C51B9", "680E45F7-5A93-45DE-BEF0-AE7F717C3823")> _
Public Class cmdPointSource
    Implements ICommand
    <ComRegisterFunction()> _
    Public Overloads Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Overloads Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

#Region "ICommand Members"

    Public ReadOnly Property Bitmap() As Integer Implements ICommand.Bitmap
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ICommand.Caption
        Get
            Caption = "Point Source Discharges"

        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ICommand.Category
        Get
            Category = "SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ICommand.Checked
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Enabled() As Boolean Implements ICommand.Enabled
        Get
            Dim executingAssembly As Reflection.Assembly

            Dim CurrentAssemblyStr As String

            ' The folder of this assembly plus a trailing backslash becomes strSWATAppPath; for an
            ' assembly at C:\Tools\Edit.dll it is C:\Tools\.
            executingAssembly = Reflection.Assembly.GetExecutingAssembly

            CurrentAssemblyStr = executingAssembly.Location

            strSWATAppPath = Path.GetDirectoryName(CurrentAssemblyStr) & "\"

            ' Cleared first, so an early exit below also leaves the other bSetup-gated commands
            ' disabled.
            bSetup = False

            Dim fso As Scripting.FileSystemObject

            fso = CreateObject("Scripting.FileSystemObject")

            m_wsnOutGDB = m_pApp.Caption

            ' If no file exists behind the caption, the getter returns False before any database
            ' access.
            If fso.FileExists(m_wsnOutGDB) = False Then
                Enabled = False

                Exit Property

            End If

            ' The raster and text-file paths below are built on this project folder.
            m_wsnProject = FileDir(m_wsnOutGDB)

            Dim pWorkspace As IFeatureWorkspace

            Dim pTable As ITable

            Dim pCursor As ICursor

            Dim pRow As IRow

            Dim projDB As String

            Dim rasGDBname As String

            projDB = FileName(m_wsnOutGDB, False)

            pWorkspace = openAccessWorkspace(m_wsnOutGDB)

            pTable = pWorkspace.OpenTable("MasterProgress")

            pCursor = pTable.Search(Nothing, False)

            ' Only the first row of an unfiltered search is read; it is expected to hold the
            ' project's progress fields.
            pRow = pCursor.NextRow

            rasGDBname = pRow.Value(pRow.Fields.FindField("RasterGDB"))

            ' RasterGDB is joined to the project folder with a backslash, while SwatGDB is used as
            ' stored.
            m_wsnRasGDB = m_wsnProject & "\" & rasGDBname

            m_wsnSwatGDB = pRow.Value(pRow.Fields.FindField("SwatGDB"))

            m_wsnTextInOut = m_wsnProject & "\Scenarios\Default\TxtInOut"

            ' The text writers (007) read the paths of their own module.
            SWAT_InputFileGen.Module1.m_wsnProject = m_wsnProject : SWAT_InputFileGen.Module1.m_wsnOutGDB = m_wsnOutGDB
            SWAT_InputFileGen.Module1.m_wsnSwatGDB = m_wsnSwatGDB : SWAT_InputFileGen.Module1.m_wsnTextInOut = m_wsnTextInOut

            ' Setup counts as done only when DoneModelSetup equals 1; any other value leaves the
            ' gated commands disabled.
            If pRow.Value(pRow.Fields.FindField("DoneModelSetup")) = 1 Then

                bSetup = True

            Else

                bSetup = False

            End If

            ' The cursor and row are released, the other COM references dropped and a collection
            ' forced. The framework polls Enabled often, so this whole read repeats on each poll.
            If Marshal.IsComObject(pRow) Then Marshal.ReleaseComObject(pRow)
            If Marshal.IsComObject(pCursor) Then Marshal.ReleaseComObject(pCursor)
            pCursor = Nothing

            pRow = Nothing

            pTable = Nothing

            pWorkspace = Nothing

            GC.Collect()

            If bSetup = True Then
                Enabled = True
            Else
                Enabled = False
            End If
        End Get
    End Property

    Public ReadOnly Property HelpContextID() As Integer Implements ICommand.HelpContextID
        Get
            Return Nothing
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
            Name = "Point Source Discharges"
        End Get
    End Property

    Public Sub OnClick() Implements ICommand.OnClick
        ' Opens the same dialog as the inlet command but with mType "pp"; all three settings are
        ' applied before the modal ShowDialog.
        frmSelPtSrcForm = New frmSelPtSrc
        frmSelPtSrcForm.Text = "Select Point Source"
        frmSelPtSrcForm.mLabelText = "Select Point Source"
        frmSelPtSrcForm.mType = "pp"
        frmSelPtSrcForm.ShowDialog()
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
        ' Assigned without a cast; Enabled reads m_pApp.Caption, so this must run first.
        m_pApp = hook
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ICommand.Tooltip
        Get
            Return Nothing
        End Get
    End Property

#End Region
End Class
End Namespace
