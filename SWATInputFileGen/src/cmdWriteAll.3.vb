' Adds the ArcMap command that writes the full set of input files in one pass and then marks model
' setup as done. Enabled works like cmdWeather's: it treats the application caption as the project
' database path and reads the first MasterProgress row. From that row it sets shared paths, the
' soil option, the land use class count and bWeat. It enables the command only when weather setup
' is flagged done. OnClick runs init and then fifteen writers in a fixed order behind a step
' progress dialog. If mgt reports failure, the remaining files are not written and the done flag
' is not set. Otherwise it stores DoneModelSetup = 1, which cmdWeather.Enabled later turns into
' bWritesEnabled.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.IO

Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog

Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Utility.CATIDs


Imports System.Data.OleDb
Imports System.Runtime.InteropServices


Namespace SWAT_InputFileGen
<Guid("EBFF893A-60E6-4C57-BA0C-8F8EA5470990"), _
 ClassInterface(ClassInterfaceType.None), _
 ComClass("EBFF893A-60E6-4C57-BA0C-8F8EA5470990", "B54AE6E2-AE38-4399-B117-9414430917C0", "335DAFAD-C122-4FD2-9409-D5D3879533CB"), _
 ProgId("SWAT_InputFileGen.cmdWriteAll")> _
Public Class cmdWriteAll
    Implements ESRI.ArcGIS.SystemUI.ICommand
#Region "COM Registration Function(s)"
    ''' <summary>
    ''' COM registration into the ArcMap command category.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' Removes that registration.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Yields 0 from the empty getter.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write All"
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get

        End Get
    End Property

    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            Dim fso As Scripting.FileSystemObject
            Dim pTable As ESRI.ArcGIS.Geodatabase.ITable
            Dim wksFName As String

            fso = CreateObject("Scripting.FileSystemObject")
            ' The caption doubles as the database path. When it names no existing file, the
            ' command is disabled.
            m_wsnOutGDB = m_pApp.Caption
            If fso.FileExists(m_wsnOutGDB) = False Then
                Enabled = False
                Exit Property
            End If


            m_wsnProject = FileDir(m_wsnOutGDB)

            Dim m_PFeatureWorkspace As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace
            Dim pcurMasProg As ICursor
            Dim prowMasProg As IRow

            Dim sRasGDB As String 'raster geodatabase path
            Dim sSwatGDB As String 'SWAT geodatabase path

            wksFName = FileName(m_wsnOutGDB, False)
            m_PFeatureWorkspace = openAccessWorkspace(m_wsnOutGDB)
            ' Only the first MasterProgress row is used, and the row must exist.
            pTable = m_PFeatureWorkspace.OpenTable("MasterProgress")
            pcurMasProg = pTable.Search(Nothing, False)
            prowMasProg = pcurMasProg.NextRow
            'check raster GDB
            sRasGDB = prowMasProg.Value(prowMasProg.Fields.FindField("RasterGDB"))

            m_wsnRasGDB = m_wsnProject & "\" & sRasGDB    'raster geodata base path
            'check swat GDB
            sSwatGDB = prowMasProg.Value(prowMasProg.Fields.FindField("SwatGDB"))
            m_wsnSwatGDB = sSwatGDB

            m_wsnGrid = m_wsnProject & "\Watershed\Grid"
            m_wsnText = m_wsnProject & "\Watershed\text"
            m_wsnTextInOut = m_wsnProject & "\Scenarios\Default\TxtInOut"
            ' SoilOption and NumLuClasses are copied into shared variables during every Enabled
            ' poll, so they hold whatever the last poll read.
            sSoilOption = prowMasProg.Value(prowMasProg.Fields.FindField("SoilOption"))
            lNumberOfLUClasses = prowMasProg.Value(prowMasProg.Fields.FindField("NumLuClasses"))

            ' DoneWeather equal to 1 sets the shared bWeat. The individual Sub, Swq and Wgn
            ' commands also combine bWeat with their own flags.
            If prowMasProg.Value(prowMasProg.Fields.FindField("DoneWeather")) = 1 Then
                bWeat = True
            Else
                bWeat = False
            End If

            pcurMasProg = Nothing
            prowMasProg = Nothing
            pTable = Nothing
            m_PFeatureWorkspace = Nothing

            ' Enabled mirrors bWeat, so the weather step must be finished before Write All is
            ' offered.
            If bWeat = True Then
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
            Name = "Write All"
        End Get
    End Property


    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        Dim pFact As IProgressDialogFactory
        Dim pProDial As IProgressDialog2
        Dim pStepPro As IStepProgressor
        Dim pFeatureWorkspace As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace 'IFeatureWorkspace
        Dim pcurMasProg As ESRI.ArcGIS.Geodatabase.ICursor 'ICursor
        Dim pTableMasPro As ESRI.ArcGIS.Geodatabase.ITable 'ITable
        Dim pRowMasProg As ESRI.ArcGIS.Geodatabase.IRow 'IRow

        ' The answer goes into the shared bDefaults before any writer runs, so every writer called
        ' below sees the same choice.
        If MsgBox("Will you be using default Manning's N and heat unit inputs (U.S. only)?", MsgBoxStyle.YesNo, "ArcSWAT") = vbYes Then
            bDefaults = True
        Else
            bDefaults = False
        End If

        pFact = New ProgressDialogFactoryClass
        ' Creates a step progressor with no cancel tracker and no parent window handle. The same
        ' object is then used through IProgressDialog2 for its title and description.
        pStepPro = pFact.Create(Nothing, 0)
        pStepPro.MinRange = 0
        ' Fifteen writers each take one step of 1, so the bar runs from 0 to 15. For example,
        ' after the MGT step it stands at 9 of 15, and it reaches 15 at the CIO step.
        pStepPro.MaxRange = 15
        pStepPro.StepValue = 1
        pProDial = pStepPro

        pProDial.Title = "ArcSWAT - Write Input Files"
        pProDial.ShowDialog()
        ' The writers need the application set by init, so init runs once before the first of
        ' them.
        Call init(m_pApp)

        pProDial.Description = "FIG file. #1 of 14 files"
        ' The step is taken and the dialog shown before each writer starts, so the bar shows the
        ' file being written rather than the one just finished.
        pStepPro.Step()
        pStepPro.Show()
        Call fig()

        pProDial.Description = "SOL file. #2 of 14 files"
        pStepPro.Step()
        pStepPro.Show()
        Call sol()

        pProDial.Description = "WGN file. #3 of 14 files"
        pStepPro.Step()
        pStepPro.Show()
        Call wgn()

        pProDial.Description = "SUB file. #4 of 14 files"
        pStepPro.Step()
        pStepPro.Show()
        Call subb()

        pProDial.Description = "HRU file. #5 of 14 files"
        pStepPro.Step()
        pStepPro.Show()
        Call hru()

        pProDial.Description = "RTE file. #6 of 14 files"
        pStepPro.Step()
        pStepPro.Show()
        Call rte()


        pProDial.Description = "GW file. #7 of 14 files"
        pStepPro.Step()
        pStepPro.Show()
        Call gw()

        pProDial.Description = "WUS file. #8 of 14 files"
        pStepPro.Step()
        pStepPro.Show()
        Call wus()

        pProDial.Description = "MGT file. #9 of 14 files"
        pStepPro.Step()
        pStepPro.Show()
        ' mgt is the only writer whose result is checked. False closes the dialog and returns,
        ' which leaves CHM through CIO unwritten and DoneModelSetup unchanged.
        If mgt() = False Then
            pProDial.HideDialog()
            Exit Sub
        End If

        pProDial.Description = "CHM file. #10 of 14 files"
        pStepPro.Step()
        pStepPro.Show()
        Call chm()

        pProDial.Description = "PND file. #11 of 14 files"
        pStepPro.Step()
        pStepPro.Show()
        Call pnd()

        pProDial.Description = "SWQ file. #12 of 14 files"
        pStepPro.Step()
        pStepPro.Show()
        Call swq()

        pProDial.Description = "BSN file. #13 of 14 files"
        pStepPro.Step()
        pStepPro.Show()
        Call bsn()

        pProDial.Description = "WWQ file. #14 of 14files"
        pStepPro.Step()
        pStepPro.Show()
        Call wwq()

        pProDial.Description = "CIO file. #14 of 14files"
        pStepPro.Step()
        pStepPro.Show()
        Call cio()

        ' The dialog is closed before the database is updated and the final message box appears.
        pProDial.HideDialog()

        'set masterprogress to done
        pFeatureWorkspace = openAccessWorkspace(m_wsnOutGDB)
        pTableMasPro = pFeatureWorkspace.OpenTable("MasterProgress")
        pcurMasProg = pTableMasPro.Search(Nothing, False)
        pRowMasProg = pcurMasProg.NextRow

        ' Marks the first MasterProgress row as set up. Store persists the change, and
        ' cmdWeather.Enabled reads it on its next poll to set bWritesEnabled.
        pRowMasProg.Value(pTableMasPro.FindField("DoneModelSetup")) = 1
        pRowMasProg.Store()

        pRowMasProg = Nothing
        pcurMasProg = Nothing
        pTableMasPro = Nothing
        pFeatureWorkspace = Nothing
        MsgBox("Finished writing required tables.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "ArcSWAT")

    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = hook
    End Sub
  ''' <summary>
  ''' Returns Nothing because the getter is empty.
  ''' </summary>
  Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property

End Class
End Namespace
