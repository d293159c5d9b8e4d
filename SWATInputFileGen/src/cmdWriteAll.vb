' Adds the Write All command to ArcMap, which writes every model input file in one pass. Enabled
' reads the project's MasterProgress table and, as it does so, fills the shared project-path and
' soil and land-use globals. It enables the command only when weather has been done. OnClick asks
' whether defaults are used, runs the shared writer routines in a fixed order behind a step
' progress dialog, and on success sets DoneModelSetup in MasterProgress. A failed management write
' stops the run before the later files and leaves that flag untouched.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports System
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geometry
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.ADF.CATIDs

Namespace SWAT_InputFileGen
''' <summary>
''' ComClass takes the class, interface and event GUIDs used to expose the type to COM. The ProgID
''' is the string the Write Input Tables menu uses to find this command, so the two must stay in
''' step.
''' </summary>
<ComClass("EBFF893A-60E6-4C57-BA0C-8F8EA5470990", "B54AE6E2-AE38-4399-B117-9414430917C0", "335DAFAD-C122-4FD2-9409-D5D3879533CB"), ProgIdAttribute("SWAT_InputFileGen.cmdWriteAll")> _
Public Class cmdWriteAll
    Implements ICommand

#Region "Component Category Registration"
    ''' <summary>
    ''' Called during COM registration and unregistration, so the command is added to or removed
    ''' from the ArcMap commands component category.
    ''' </summary>
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

    ''' <summary>
    ''' Empty getters return the type's default (0, False or Nothing), so the command has no bitmap,
    ''' check state, help or tooltip.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ICommand.Bitmap
        Get

        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ICommand.Caption
        Get
            Caption = "Write All"
        End Get
    End Property
    Public ReadOnly Property Category() As String Implements ICommand.Category
        Get
            Category = "SWAT Tools"

        End Get
    End Property
    Public ReadOnly Property Checked() As Boolean Implements ICommand.Checked
        Get

        End Get
    End Property

    ''' <summary>
    ''' Runs each time the framework asks whether to enable the button, so the table read below
    ''' happens on every poll.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ICommand.Enabled
        Get
            'project not updated
            Dim pFso As Scripting.FileSystemObject
            pFso = CreateObject("Scripting.FileSystemObject")
            ' The application caption is taken as the path of the project database. If no file
            ' exists at that path the command stays disabled and none of the globals below are
            ' refreshed.
            m_wsnOutGDB = m_pApp.Caption
            If pFso.FileExists(m_wsnOutGDB) = False Then
                Enabled = False
                Return Enabled
            Else
                m_wsnProject = FileDir(m_wsnOutGDB)
            End If
            Dim sFile As String = m_wsnOutGDB
            Dim bFolder As Boolean = False
            Dim sGDBName As String = FileName$(sFile, bFolder)
            ' Opens the project database and reads only the first row of MasterProgress; each
            ' project setting below comes from that one row.
            Dim pFWS As IFeatureWorkspace = openAccessWorkspace(m_wsnOutGDB)

            Dim pITable As ITable
            pITable = pFWS.OpenTable("MasterProgress")
            Dim pcursor As ICursor
            pcursor = pITable.Search(Nothing, False)
            Dim prow As IRow
            prow = pcursor.NextRow

            Dim sRasGDB As String
            sRasGDB = prow.Value(prow.Fields.FindField("RasterGDB"))
            ' RasterGDB is stored relative to the project folder, so a folder C:\Proj and a value
            ' RasterStore.mdb give C:\Proj\RasterStore.mdb, while SwatGDB is kept exactly as
            ' stored.
            m_wsnRasGDB = m_wsnProject & "\" & sRasGDB
            Dim sSwatGDB As String
            sSwatGDB = prow.Value(prow.Fields.FindField("SwatGDB"))
            m_wsnSwatGDB = sSwatGDB
            ' The Grid, text and TxtInOut folders are fixed locations under the project folder,
            ' not values read from the table.
            m_wsnGrid = m_wsnProject & "\Watershed\Grid"
            m_wsnText = m_wsnProject & "\Watershed\text"
            m_wsnTextInOut = m_wsnProject & "\Scenarios\Default\TxtInOut"

            'soils data
            sSoilOption = prow.Value(prow.Fields.FindField("SoilOption"))
            ' CInt throws if NumLuClasses holds a null or non-numeric value, and the exception
            ' then leaves the getter.
            lNumberOfLUClasses = CInt(prow.Value(prow.Fields.FindField("NumLuClasses")))

            'weather generator modified manually for now, (update autoweathmaker???)
            If prow.Value(prow.Fields.FindField("DoneWeather")) = 1 Then
                ' Only a DoneWeather value of 1 counts; any other value, including 0, leaves bWeat
                ' False.
                bWeat = True
            Else
                bWeat = False
            End If

            pcursor = Nothing
            prow = Nothing
            pITable = Nothing
            pFWS = Nothing

            ' Enablement depends solely on the weather flag; the other fields are read only to set
            ' shared globals.
            If bWeat Then
                Enabled = True
                Return Enabled
            Else
                Enabled = False
                Return Enabled
            End If
        End Get
    End Property
    Public ReadOnly Property HelpContextID() As Integer Implements ICommand.HelpContextID
        Get

        End Get
    End Property
    Public ReadOnly Property HelpFile() As String Implements ICommand.HelpFile
        Get

        End Get
    End Property
    Public ReadOnly Property Message() As String Implements ICommand.Message
        Get

        End Get
    End Property
    Public ReadOnly Property Name() As String Implements ICommand.Name
        Get
            Name = "Write All"

        End Get
    End Property
    ''' <summary>
    ''' Writes every input file in sequence. It relies on m_wsnOutGDB having been set by the Enabled
    ''' getter, since that path is reused here when updating MasterProgress.
    ''' </summary>
    Public Sub OnClick() Implements ICommand.OnClick
        Dim resp As MsgBoxResult
        'prompt for using default values
        resp = MsgBox("Will you be using default Manning's N and heat unit inputs (U.S. only)?", _
                            MsgBoxStyle.YesNo, "ArcSWAT")
        ' Stored in a shared flag before any writer runs; any answer other than Yes sets it False.
        If resp = MsgBoxResult.Yes Then
            bDefaults = True
        Else
            bDefaults = False
        End If

        'Project should have been changed over by now.
        '  project files have been made. (GDB is set)
        '  project files have been modified. (Soils information set via DSM or CURAND)
        '  (watershed slopes layer generated)
        '  weather stations have been calculated. (weather data written to file)
        '  current land use information? (never changed from StreamCSV)


        Dim pITable As ITable
        Dim pFWS As IFeatureWorkspace
        Dim pcursor As ICursor
        Dim prow As IRow

        Dim pProgD As IProgressDialogFactory
        pProgD = New ProgressDialogFactory
        Dim _pStepProg As IStepProgressor
        Dim _pProgDlg As IProgressDialog2
        Dim pTrackCan As ITrackCancel
        ' Creates the step progressor and its dialog in one call. The same object is cast to
        ' IProgressDialog2 below to set the title and description.
        _pStepProg = pProgD.Create(pTrackCan, 0)
        _pStepProg.MinRange = 0
        ' The range is 0 to 17 with a step of 1. Each file below advances the bar by one step
        ' before it is written.
        _pStepProg.MaxRange = 17
        _pStepProg.StepValue = 1
        _pProgDlg = _pStepProg
        _pProgDlg.Title = "ArcSWAT - Write Input Files"
        _pProgDlg.ShowDialog()

        'fig.fig
        init(m_pApp)

        ' init runs once before the first file. Each block then sets the description, advances one
        ' step and shows the bar before calling its writer, so the bar names the file being
        ' written rather than one already finished.
        _pProgDlg.Description = "FIG file. #1 of 16 Files"
        _pStepProg.Step()
        _pStepProg.Show()
        fig()
        'soil.sol
        _pProgDlg.Description = "SOL file. #2 of 16 Files"
        _pStepProg.Step()
        _pStepProg.Show()
        sol()
        'atmo.wgn
        _pProgDlg.Description = "WGN file. #3 of 16 Files"
        _pStepProg.Step()
        _pStepProg.Show()
        wgn()
        'subbasin.sub
        _pProgDlg.Description = "SUB file. #4 of 16 Files"
        _pStepProg.Step()
        _pStepProg.Show()
        subb()
        'hru.hru
        _pProgDlg.Description = "HRU file. #5 of 16 Files"
        _pStepProg.Step()
        _pStepProg.Show()
        hru()
        'routing.rte
        _pProgDlg.Description = "RTE file. #6 of 16 Files"
        _pStepProg.Step()
        _pStepProg.Show()
        rte()
        'ground water.gw
        _pProgDlg.Description = "GW file. #7 of 16 Files"
        _pStepProg.Step()
        _pStepProg.Show()
        gw()
        'water use.wus
        _pProgDlg.Description = "WUS file. #8 of 16 Files"
        _pStepProg.Step()
        _pStepProg.Show()
        wus()
        'management.mgt
        _pProgDlg.Description = "MGT file. #9 of 16 Files"
        _pStepProg.Step()
        _pStepProg.Show()
        'If user does not check Use Default, then need to input Manning's N 
        'values as well, before WriteMgt is called in WriteInputFiles module.
        If mgt() = False Then
            ' When mgt reports failure the dialog is closed and the run stops, so CHM through CIO
            ' are not written and DoneModelSetup keeps its old value.
            MsgBox("Writing MGT table NOT successful.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "ArcSWAT")
            _pProgDlg.HideDialog()
            _pProgDlg = Nothing
            Exit Sub
        End If
        'chemical.chm
        _pProgDlg.Description = "CHM file. #10 of 16 Files"
        _pStepProg.Step()
        _pStepProg.Show()
        chm()
        'pond.pnd
        _pProgDlg.Description = "PND file. #11 of 16 Files"
        _pStepProg.Step()
        _pStepProg.Show()
        ' lid is called right after pnd without its own description or progress step.
        pnd()
        'low impact development.lid
        lid()
        'stream-land.swq
        _pProgDlg.Description = "SWQ file. #12 of 16 Files"
        _pStepProg.Step()
        _pStepProg.Show()
        swq()
        'septic.sep
        _pProgDlg.Description = "SEP file. #12 of 16 Files"
        _pStepProg.Step()
        _pStepProg.Show()
        sep()
        'ops.ops
        _pProgDlg.Description = "OPS file. #13 of 16 files"
        _pStepProg.Step()
        _pStepProg.Show()
        ops()
        'bsn.bsn
        _pProgDlg.Description = "BSN file. #14 of 16 files"
        _pStepProg.Step()
        _pStepProg.Show()
        bsn()
        'watershed.wwq
        _pProgDlg.Description = "WWQ file. #15 of 16 Files"
        _pStepProg.Step()
        _pStepProg.Show()
        wwq()
        'input.CIO
        _pProgDlg.Description = "CIO file. #16 of 16 Files"
        _pStepProg.Step()
        _pStepProg.Show()
        cio()
        _pProgDlg.HideDialog()
        ' Re-opens the database after all writers return and sets DoneModelSetup to 1 on the first
        ' MasterProgress row; Store commits the change. An exception from any writer leaves this
        ' section before it runs.
        pFWS = openAccessWorkspace(m_wsnOutGDB)
        pITable = pFWS.OpenTable("MasterProgress")
        pcursor = pITable.Search(Nothing, False)
        prow = pcursor.NextRow


        'update masterprogress
        prow.Value(pITable.FindField("DoneModelSetup")) = 1
        prow.Store()

        prow = Nothing
        pcursor = Nothing
        pITable = Nothing
        pFWS = Nothing
        MsgBox("Finished writing required tables.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "ArcSWAT")

    End Sub
    ''' <summary>
    ''' The hook is kept in the shared m_pApp, which the Enabled getter reads and init receives.
    ''' </summary>
    Public Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
        m_pApp = hook

    End Sub
    Public ReadOnly Property Tooltip() As String Implements ICommand.Tooltip
        Get

        End Get
    End Property

End Class
End Namespace
