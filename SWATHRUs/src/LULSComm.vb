' Provides the Define Land Use and Soil data command, which opens the land use and soil form. Its
' Enabled check does more than decide availability. It records the extension's install folder and
' reads the MasterProgress row of the project database named by the application caption. From that
' row it fills shared paths for the raster database, the SWAT database, the watershed grid and
' text folders, and the default scenario TxtInOut folder. These paths are set before the
' DoneWSDDel flag is checked, so they are refreshed even when the command ends up disabled.
Option Strict Off
Option Explicit On

Imports System
Imports System.Reflection
Imports VB = Microsoft.VisualBasic
Imports ESRI.ArcGIS.SystemUI
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs

<ComClass("5AB88B8A-62E5-4269-9196-D02C921589C6", "2504669C-49F2-4279-AB47-9DA3D2FDE698", "035004E3-2BA9-4C3E-8777-9AD87CB16D32"), _
  ProgId("SWAT_HRUs.LUSoils")> Public Class LUSoils
    Implements ESRI.ArcGIS.SystemUI.ICommand
    Public Shared ReadOnly COMMAND_CAPTION As String = "Define Land Use and Soil data"
    '-------------------------------------------------------------------

#Region "COM Registration Function(s)"
    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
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

    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            'Check to see if the Progress file exists on this project
            Dim pRow As ESRI.ArcGIS.Geodatabase.IRow
            Dim pCursor As ESRI.ArcGIS.Geodatabase.ICursor
            Dim pWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace
            Dim pFeatureWorkspace As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace
            Dim pTable As ESRI.ArcGIS.Geodatabase.ITable
            Dim strGridValidate As String
            Dim strRasValidate As String
            Dim strWatershedValidate As String

            'Get the path for the SWATHRUs extention
            Dim assem As [Assembly] = [Assembly].GetExecutingAssembly
            Dim strPath As String
            strPath = assem.Location
            ' The trailing backslash lets callers append a file name directly to strSWATAppPath.
            strSWATAppPath = System.IO.Path.GetDirectoryName(strPath) & "\"

            Dim fsoScript As Scripting.FileSystemObject = CreateObject("Scripting.FileSystemObject")
            m_wsnOutGDB = m_pApp.Caption
            ' Without the project database file, the shared paths below keep their earlier values
            ' and bWsdDel is cleared.
            If (fsoScript.FileExists(m_wsnOutGDB) = False) Then
                bWsdDel = False
                Return False
            End If
            ' Every path built below that uses the project folder starts from this value.
            m_wsnProject = FileDir(m_wsnOutGDB)
            Dim sWshFile As String = m_wsnOutGDB
            strWatershedValidate = FileName(sWshFile, False)

            pFeatureWorkspace = openAccessWorkspace(m_wsnOutGDB)
            pTable = pFeatureWorkspace.OpenTable("MasterProgress")

            pCursor = pTable.Search(Nothing, False)
            pRow = pCursor.NextRow

            strRasValidate = pRow.Value(pRow.Fields.FindField("RasterGDB"))   'RasterGDB

            ' RasterGDB holds a name relative to the project folder and is joined to it with a
            ' backslash.
            m_wsnRasGDB = m_wsnProject & "\" & strRasValidate

            ' SwatGDB is used as stored, with no project folder prefix.
            m_wsnSwatGDB = pRow.Value(pRow.Fields.FindField("SwatGDB"))

            ' These are fixed subfolders; a project folder of X:\Proj gives
            ' X:\Proj\Watershed\Grid, and likewise Watershed\text and Scenarios\Default\TxtInOut.
            m_wsnGrid = m_wsnProject & "\Watershed\Grid"
            m_wsnText = m_wsnProject & "\Watershed\text"
            m_wsnTextInOut = m_wsnProject & "\Scenarios\Default\TxtInOut"


            ' Only a DoneWSDDel value of 1 enables the command and sets bWsdDel; any other value
            ' disables the command and clears the flag.
            If pRow.Value(pRow.Fields.FindField("DoneWSDDel")) = 1 Then
                ' Both branches release the row and cursor, so their COM objects are freed before
                ' the property returns.
                If Marshal.IsComObject(pRow) Then Marshal.ReleaseComObject(pRow)
                If Marshal.IsComObject(pCursor) Then Marshal.ReleaseComObject(pCursor)
                pCursor = Nothing
                pRow = Nothing
                pTable = Nothing
                pFeatureWorkspace = Nothing

                bWsdDel = True
                Return True
            Else
                If Marshal.IsComObject(pRow) Then Marshal.ReleaseComObject(pRow)
                If Marshal.IsComObject(pCursor) Then Marshal.ReleaseComObject(pCursor)
                pCursor = Nothing
                pRow = Nothing
                pTable = Nothing
                pFeatureWorkspace = Nothing

                bWsdDel = False
                Return False
            End If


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
            Return "Define Land Use and Soil data"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "Land Use and Soil Definition"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        '
        'Create new LU/Soil form and spit out analysis tables
        '
        frmLuSoils = New frmLULS()
        ' Each click creates a new modal form, replacing the instance held in frmLuSoils, and
        ' passes it the application from Extension.Startup.
        frmLuSoils.init(m_pApp)
        frmLuSoils.ShowDialog()


    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate

    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Return "Define Land Use and Soil data"
        End Get
    End Property


End Class
