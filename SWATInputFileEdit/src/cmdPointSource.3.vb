' Adds a "Point Source Discharges" button whose Enabled getter also refreshes the project state
' that the other SWAT commands share. Each query of Enabled treats the application caption as the
' path of the output geodatabase; m_pApp is stored by another command's OnCreate. The getter opens
' that geodatabase, reads the first row of MasterProgress, and derives the raster, SWAT and
' TxtInOut locations along with the bSetup flag. The other commands only read bSetup, so their
' enabled state follows whatever this getter last stored. OnClick opens frmSelPtSrc with type
' "pp", the same form that cmdInlet opens with "ppi".
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

Imports System.IO

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports SWAT_InputFileGen.mSwatFunctions
Imports ESRI.ArcGIS.ADF.CATIDs

Namespace SWAT_InputFileEdit
''' <summary>
''' The three GUIDs are the class, interface and event IDs that ComClass exposes to COM. Existing
''' registrations rely on them staying the same.
''' </summary>
<ComClass("1A96D358-E18D-44E7-829B-8B839E58B931", "0FBC5DAD-69E8-492B-A988-E55F1D4C51B9", "680E45F7-5A93-45DE-BEF0-AE7F717C3823"), _
 ProgId("SWAT_InputFileEdit.cmdPointSource")> _
Public Class cmdPointSource
    Implements ESRI.ArcGIS.SystemUI.ICommand

    ''' <summary>
    ''' The COM registration tool calls this, and MxCommands.Register lists the class in the
    ''' application's command category.
    ''' </summary>
    <ComRegisterFunction()> Public Overloads Shared Sub Reg(ByVal regKey As String)

        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> Public Overloads Shared Sub Unreg(ByVal regKey As String)

        MxCommands.Unregister(regKey)
    End Sub


    Public Sub New()
        MyBase.New()
    End Sub


#Region "ICommand Members"
    'return the tool's bitmap
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property
    'return the button caption
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Caption = "Point Source Discharges"
        End Get
    End Property
    'return the defined category
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Category = "SWAT Tools"
        End Get
    End Property
    'return checkmark for tool button
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
            Checked = False
        End Get
    End Property
    'return enabled/disabled for tool button
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            Dim exePath As System.Reflection.Assembly
            ' strSWATAppPath becomes the folder of the running assembly with a trailing backslash,
            ' so a file name can be appended directly. For example, an assembly loaded from
            ' C:\Tools\SwatEdit.dll gives "C:\Tools\".
            exePath = System.Reflection.Assembly.GetExecutingAssembly
            Dim strExePath As String = exePath.Location
            strSWATAppPath = Path.GetDirectoryName(strExePath) + "\"

            ' The flag is cleared before any check, so an early return, such as when the caption
            ' is not an existing file, also leaves every bSetup-gated command disabled.
            bSetup = False

            Dim fso As Scripting.FileSystemObject
            fso = CreateObject("Scripting.FileSystemObject")
            ' The application caption is taken as the full path of the output geodatabase. If no
            ' file exists at that path, the getter returns False immediately.
            m_wsnOutGDB = m_pApp.Caption
            If Not fso.FileExists(m_wsnOutGDB) Then
                Return False
            End If

            ' FileDir derives the project folder from the geodatabase path. The raster geodatabase
            ' path and the TxtInOut path built below are both placed under this folder.
            m_wsnProject = FileDir(m_wsnOutGDB)

            Dim mOutGDBName As String
            Dim mRasGDB As String
            Dim mSwatGDB As String
            Dim pFeatWorkspace As IFeatureWorkspace
            Dim pTable As ITable
            Dim pCursor As ICursor
            Dim pRow As IRow
            mOutGDBName = FileName(m_wsnOutGDB, False)
            pFeatWorkspace = openAccessWorkspace(m_wsnOutGDB)

            ' The search uses no filter and only its first row is read, so any further rows in
            ' MasterProgress have no effect.
            pTable = pFeatWorkspace.OpenTable("MasterProgress")
            pCursor = pTable.Search(Nothing, False)
            pRow = pCursor.NextRow
            mRasGDB = pRow.Value(pRow.Fields.FindField("RasterGDB"))
            ' RasterGDB is joined to the project folder with a backslash. For example, project
            ' "D:\Proj" and RasterGDB "Raster.mdb" give "D:\Proj\Raster.mdb". SwatGDB below is
            ' kept exactly as stored, without that prefix.
            m_wsnRasGDB = m_wsnProject & "\" & mRasGDB

            mSwatGDB = pRow.Value(pRow.Fields.FindField("SwatGDB"))
            m_wsnSwatGDB = mSwatGDB

            ' The TxtInOut folder is always derived from the project folder with this fixed
            ' relative path. It does not come from a field in MasterProgress.
            m_wsnTextInOut = m_wsnProject & "\Scenarios\Default\TxtInOut"

            ' Only a DoneModelSetup value equal to 1 counts as setup done. Because Option Strict
            ' is Off, the comparison is late-bound, and 0 or any other value leaves bSetup False.
            If pRow.Value(pRow.Fields.FindField("DoneModelSetup")) = 1 Then
                bSetup = True
            Else
                bSetup = False
            End If

            ' Releases the row and cursor and drops the references to the table and workspace so
            ' the collection below can release their COM objects.
            Marshal.ReleaseComObject(pRow)
            Marshal.ReleaseComObject(pCursor)
            pCursor = Nothing
            pRow = Nothing
            pTable = Nothing
            pFeatWorkspace = Nothing

            GC.Collect()

            ' The returned value mirrors the bSetup just stored, so after each query this button
            ' agrees with the bSetup-gated commands.
            If bSetup = True Then
                Enabled = True
            Else
                Enabled = False
            End If
        End Get
    End Property
    'return helpcontext ID for tool button
    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            HelpContextID = 0
        End Get
    End Property
    'return helpfile for tool button
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            HelpFile = vbNullString
        End Get
    End Property
    'return tool's status bar message
    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            Message = vbNullString
        End Get
    End Property
    'return tool's name
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Name = "Point Source Discharges"
        End Get
    End Property
    'return tool's tooltip
    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Tooltip = vbNullString

        End Get
    End Property
    'activated when the user clicks on the tool
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick

        ' This is the same form class that cmdInlet uses. Here the title, the label and mType "pp"
        ' select the point-source variant, and all three must be set before the modal ShowDialog
        ' call.
        frmSelPtSrcForm = New frmSelPtSrc
        frmSelPtSrcForm.Text = "Select Point Source"
        frmSelPtSrcForm.mLabelText = "Select Point Source"
        frmSelPtSrcForm.mType = "pp"
        frmSelPtSrcForm.ShowDialog()
    End Sub
    'this routine initializes the tool
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' Nothing set
    End Sub

#End Region
End Class
End Namespace
