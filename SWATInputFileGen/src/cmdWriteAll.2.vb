' Provides the ArcMap command that generates the complete set of SWAT input files in one pass.
' Enabled, evaluated by the host, reloads project paths, the soil option, the land use class count
' and the weather flag from the first MasterProgress row. It enables the command once weather is
' recorded as done. OnClick asks whether default Manning's N and heat unit inputs apply, calls
' init, then runs fifteen routines in fixed order behind a step progress dialog, stopping early
' only if mgt returns False. After a complete run it sets DoneModelSetup, which the weather
' command reads to enable individual writes.
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.SystemUI
Imports System.Runtime.InteropServices
Imports System.Math
Imports System.Windows.Forms
Namespace SWAT_InputFileGen
' ************************************************************************
'' <summary>
'' Write all input files at once
'' </summary>
' ************************************************************************
<ComClass("EBFF893A-60E6-4C57-BA0C-8F8EA5470990", "B54AE6E2-AE38-4399-B117-9414430917C0", "335DAFAD-C122-4FD2-9409-D5D3879533CB"), ProgId("SWAT_InputFileGen.cmdWriteAll")> _
Public Class cmdWriteAll : Implements ICommand

    <ComRegisterFunction()> Overloads Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> Overloads Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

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

    Public ReadOnly Property Enabled() As Boolean Implements ICommand.Enabled
        Get
            'write-all button

            Dim FS As Scripting.FileSystemObject = CreateObject("Scripting.FileSystemObject")
            ' The caption is taken as the project database path; a missing file disables the
            ' command.
            m_wsnOutGDB = m_pApp.Caption
            If FS.FileExists(m_wsnOutGDB) = False Then Return False
            m_wsnProject = FileDir(m_wsnOutGDB)


            Dim sFName As String, strGDBName As String
            sFName = FileName(m_wsnOutGDB)
            Dim pWSF As IFeatureWorkspace
            pWSF = openAccessWorkspace(m_wsnOutGDB)
            'open the master progess table
            Dim pTable As ITable, pRow As IRow, pCursor As ICursor
            pTable = pWSF.OpenTable("MasterProgress")
            pCursor = pTable.Search(Nothing, False)
            ' Only the first MasterProgress row is read, so the table must not be empty.
            pRow = pCursor.NextRow 'should be only one row in the table!
            strGDBName = pRow.Value(pRow.Fields.FindField("RasterGDB"))
            m_wsnRasGDB = m_wsnProject & "\" & strGDBName
            'get name oftthe GDB with the SWAT geodatabase tables
            m_wsnSwatGDB = pRow.Value(pRow.Fields.FindField("SwatGDB"))

            'get Grid name
            m_wsnGrid = m_wsnProject & "\Watershed\Grid"
            m_wsnText = m_wsnProject & "\Watershed\text"
            m_wsnTextInOut = m_wsnProject & "\Scenarios\Default" & "\TxtInOut"

            ' These values are refreshed on each evaluation, so they reflect the database at the
            ' last check rather than at click time.
            sSoilOption = pRow.Value(pRow.Fields.FindField("SoilOption"))
            lNumberOfLUClasses = pRow.Value(pRow.Fields.FindField("NumLuClasses"))
            ' bWeat is the flag the single-file commands combine with their own prerequisite in
            ' Enabled, so this getter also governs them.
            If pRow.Value(pRow.Fields.FindField("DoneWeather")) = 1 Then
                bWeat = True
            Else
                bWeat = False
            End If

            pCursor = Nothing
            pRow = Nothing
            pTable = Nothing
            pWSF = Nothing
            ' Without DoneWeather = 1, the getter ends without assigning, so the command is
            ' reported disabled.
            If bWeat = True Then Return True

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

    Public Sub OnClick() Implements ICommand.OnClick

        'prompt the use for the input assumptions for Manning;s N and HU

        If MsgBox("Will you be using default Manning's N and heat unit inputs (U.S. only)?", MsgBoxStyle.YesNo, "ArcSWAT") = MsgBoxResult.Yes Then
            ' Yes stores True in bDefaults and any other answer stores False. It is set before
            ' init and every routine call.
            bDefaults = True
        Else
            bDefaults = False
        End If


        Dim pProgDlgFact As ESRI.ArcGIS.Framework.IProgressDialogFactory
        Dim pProg As ESRI.ArcGIS.esriSystem.IStepProgressor
        Dim pProgDlg As ESRI.ArcGIS.Framework.IProgressDialog2
        pProgDlgFact = New ESRI.ArcGIS.Framework.ProgressDialogFactory()
        ' The dialog is created with no cancel tracker and parent window handle 0.
        pProg = pProgDlgFact.Create(Nothing, 0)
        pProg.MinRange = 0
        ' Fifteen routines follow, each preceded by one Step, so the bar moves from 0 to 15 and is
        ' full once cio starts.
        pProg.MaxRange = 15
        pProg.StepValue = 1
        ' The same object, viewed as IProgressDialog2, carries the title and the per-file
        ' description.
        pProgDlg = pProg
        pProgDlg.Title = "ArcSWAT - Write Input Files"
        pProgDlg.ShowDialog()

        ' init runs after the dialog is shown and before the first routine.
        init(m_pApp)

        pProgDlg.Description = "FIG file. #1 of 14 files"
        pProg.Step()
        pProg.Show()
        fig()

        pProgDlg.Description = "SOL file. #2 of 14 files"
        pProg.Step()
        pProg.Show()
        sol()

        pProgDlg.Description = "WGN file. #3 of 14 files"
        pProg.Step()
        pProg.Show()
        wgn()

        pProgDlg.Description = "SUB file. #4 of 14 files"
        pProg.Step()
        pProg.Show()
        subb()

        pProgDlg.Description = "HRU file. #5 of 14 files"
        pProg.Step()
        pProg.Show()
        hru()

        pProgDlg.Description = "RTE file. #6 of 14 files"
        pProg.Step()
        pProg.Show()
        rte()

        Dim pTable As ITable, pCursor As ICursor, pRow As IRow
        pProgDlg.Description = "GW file. #7 of 14 files"
        pProg.Step()
        pProg.Show()
        gw()

        pProgDlg.Description = "WUS file. #8 of 14 files"
        pProg.Step()
        pProg.Show()
        wus()

        pProgDlg.Description = "MGT file. #9 of 14 files"
        pProg.Step()
        pProg.Show()
        ' mgt is the only routine whose result is checked. On False, the dialog is hidden and the
        ' method returns, so chm through cio are skipped and DoneModelSetup is left unchanged.
        If mgt() = False Then
            MsgBox("Writing MGT table NOT successful.", MsgBoxStyle.Information, "ArcSWAT")
            pProgDlg.HideDialog()
            pProgDlg = Nothing
            Exit Sub
        End If

        pProgDlg.Description = "CHM file. #10 of 14 files"
        pProg.Step()
        pProg.Show()
        chm()

        pProgDlg.Description = "PND file. #11 of 14 files"
        pProg.Step()
        pProg.Show()
        pnd()

        pProgDlg.Description = "SWQ file. #12 of 14 files"
        pProg.Step()
        pProg.Show()
        swq()

        pProgDlg.Description = "BSN file. #13 of 14 files"
        pProg.Step()
        pProg.Show()
        bsn()

        pProgDlg.Description = "WWQ file. #14 of 14files"
        pProg.Step()
        pProg.Show()
        wwq()

        pProgDlg.Description = "CIO file. #14 of 14files"
        pProg.Step()
        pProg.Show()
        cio()

        ' The dialog is hidden before the project database is updated.
        pProgDlg.HideDialog()

        Dim pRWS As IFeatureWorkspace
        'Open Master Progress
        pRWS = openAccessWorkspace(m_wsnOutGDB)
        ' The database is reopened from the m_wsnOutGDB path stored by Enabled, and its first
        ' MasterProgress row is changed.
        pTable = pRWS.OpenTable("MasterProgress")
        pCursor = pTable.Search(Nothing, False)
        pRow = pCursor.NextRow 'should be only one row in the table!

        ' Writing 1 here makes the weather command's Enabled set bWritesEnabled, which enables the
        ' single-file write commands from then on.
        pRow.Value(pTable.FindField("DoneModelSetup")) = 1
        pRow.Store()
        pRow = Nothing
        pCursor = Nothing
        pTable = Nothing
        pRWS = Nothing


        MsgBox("Finished writing required tables.", MsgBoxStyle.Information, "ArcSWAT")

    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate

        ' Enabled reads the caption through this hook and OnClick passes it to init.
        m_pApp = hook

    End Sub

    Public ReadOnly Property Tooltip() As String Implements ICommand.Tooltip
        Get
        End Get
    End Property

End Class
End Namespace
