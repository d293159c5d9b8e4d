' Lets the user pick a scenario folder, then an analysis type, then one result file, and opens
' that file in Notepad. Every path is built from the shared m_wsnProject value as
' project\Scenarios\scenario\TxtInOut\AutoCal or \Sensitivity. The handlers form a cascade:
' loading fills the scenario list, a scenario selection rebuilds the analysis choices, and an
' analysis selection rebuilds the report list. A report selection then enables OK. Each step
' clears the lists below it and disables OK, so OK can only open a report for the current scenario
' and analysis. A shared help window is opened from a context menu item and closed together with
' this form.
Imports System.ComponentModel
Imports System.Threading.Thread
Imports Scripting
Imports ESRI.ArcGIS.Framework

Namespace SWAT_RunSwat
Public Class frmReports
    Inherits System.Windows.Forms.Form

#Region "  Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    ''' <summary>
    ''' Closes the form referenced by frmReportsForm rather than Me, so Cancel only closes this
    ''' window when that reference points at this instance.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        frmReportsForm.Close()
    End Sub

    ''' <summary>
    ''' Adds the help item to the context menu, then lists every subfolder of project\Scenarios\
    ''' except "Default". For example, subfolders Default, Sim1 and Sim2 give Sim1 and Sim2.
    ''' FileSystemObject.GetFolder raises an error if the Scenarios folder does not exist.
    ''' </summary>
    Private Sub frmReports_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_HelpItem.Text = "Help"
        Me.ContextMenu1.MenuItems.Add(m_HelpItem)
        AddHandler m_HelpItem.Click, AddressOf m_HelpItem_Click
        Dim fso As New Scripting.FileSystemObject
        Dim fldr As Scripting.Folder
        Dim scenFolder As Scripting.Folder
        Dim scenFolders As Folders

        fldr = fso.GetFolder((m_wsnProject) & "\Scenarios\")
        scenFolders = fldr.SubFolders
        For Each scenFolder In scenFolders
            If scenFolder.Name <> "Default" Then
                lstSims.Items.Add(scenFolder.Name)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Clears the report list and disables OK before anything else, so a report picked for the
    ''' previous scenario cannot be opened against the new one. Each analysis caption is added only
    ''' when its folder exists, with Auto-calibration always listed first.
    ''' </summary>
    Private Sub lstSims_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSims.SelectedValueChanged
        Dim fso As New Scripting.FileSystemObject

        lstReport.Items.Clear()
        cmdOk.Enabled = False

        ' Clearing Items and Text also drops the old selection, so a scenario with neither folder
        ' leaves the combo empty and the report list stays empty.
        cboAnalysis.Items.Clear()
        cboAnalysis.Text = ""
        If fso.FolderExists(m_wsnProject & "\Scenarios\" & lstSims.SelectedItem & "\TxtInOut\AutoCal") Then
            cboAnalysis.Items.Add("Auto-calibration")
        End If
        If fso.FolderExists(m_wsnProject & "\Scenarios\" & lstSims.SelectedItem & "\TxtInOut\Sensitivity") Then
            cboAnalysis.Items.Add("Sensitivity Analysis")
        End If

        ' Setting SelectedIndex raises cboAnalysis_SelectedValueChanged, which fills lstReport for
        ' the first available analysis without a further click.
        If cboAnalysis.Items.Count > 0 Then cboAnalysis.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Builds the report list from the result files that actually exist in the chosen analysis
    ''' folder, in the order of these checks. The captions are matched literally by cmdOk_Click, so
    ''' changing one here means changing its Case there too.
    ''' </summary>
    Private Sub cboAnalysis_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAnalysis.SelectedValueChanged
        Dim fso As New Scripting.FileSystemObject

        lstReport.Items.Clear()
        cmdOk.Enabled = False

        If cboAnalysis.SelectedItem = "Auto-calibration" Then
            If fso.FileExists(m_wsnProject & "\Scenarios\" & lstSims.SelectedItem & "\TxtInOut\AutoCal\sceobjf.out") Then
                lstReport.Items.Add("Objective functions values for each optimization run")
            End If
            If fso.FileExists(m_wsnProject & "\Scenarios\" & lstSims.SelectedItem & "\TxtInOut\AutoCal\scerespons.out") Then
                lstReport.Items.Add("Model output values for all simulation runs")
            End If
            If fso.FileExists(m_wsnProject & "\Scenarios\" & lstSims.SelectedItem & "\TxtInOut\AutoCal\scepar.out") Then
                lstReport.Items.Add("Parameter values of all simulation runs")
            End If
            If fso.FileExists(m_wsnProject & "\Scenarios\" & lstSims.SelectedItem & "\TxtInOut\AutoCal\sceparobj.out") Then
                lstReport.Items.Add("Parameter values of all simulation runs and global optimization criterion")
            End If
            If fso.FileExists(m_wsnProject & "\Scenarios\" & lstSims.SelectedItem & "\TxtInOut\AutoCal\uncobjf.good") Then
                lstReport.Items.Add("Objective function values for the good parameter sets in 'goodpar.out'")
            End If
            ' senspar.out is listed for both analyses under different captions ("Parameter values"
            ' here and "Parameter values of each run" below). Both captions map to the same file
            ' name, and the folder is chosen by the analysis.
            If fso.FileExists(m_wsnProject & "\Scenarios\" & lstSims.SelectedItem & "\TxtInOut\AutoCal\senspar.out") Then
                lstReport.Items.Add("Parameter values")
            End If
            If fso.FileExists(m_wsnProject & "\Scenarios\" & lstSims.SelectedItem & "\TxtInOut\AutoCal\parasolout.out") Then
                lstReport.Items.Add("Detailed output for each optimization loop and uncertainty outputs")
            End If
            If fso.FileExists(m_wsnProject & "\Scenarios\" & lstSims.SelectedItem & "\TxtInOut\AutoCal\goodpar.out") Then
                lstReport.Items.Add("The good parameter values")
            End If
            If fso.FileExists(m_wsnProject & "\Scenarios\" & lstSims.SelectedItem & "\TxtInOut\AutoCal\bestpar.out") Then
                lstReport.Items.Add("The best parameter values")
            End If
        End If
        If cboAnalysis.SelectedItem = "Sensitivity Analysis" Then
            If fso.FileExists(m_wsnProject & "\Scenarios\" & lstSims.SelectedItem & "\TxtInOut\Sensitivity\sensresult.out") Then
                lstReport.Items.Add("List of parameter ranks")
            End If
            If fso.FileExists(m_wsnProject & "\Scenarios\" & lstSims.SelectedItem & "\TxtInOut\Sensitivity\sensout.out") Then
                lstReport.Items.Add("Detailed output with mean, variance and partial sensitivities")
            End If
            If fso.FileExists(m_wsnProject & "\Scenarios\" & lstSims.SelectedItem & "\TxtInOut\Sensitivity\senspar.out") Then
                lstReport.Items.Add("Parameter values of each run")
            End If
            If fso.FileExists(m_wsnProject & "\Scenarios\" & lstSims.SelectedItem & "\TxtInOut\Sensitivity\sensobjf.out") Then
                lstReport.Items.Add("Value of objective function for each run")
            End If
            If fso.FileExists(m_wsnProject & "\Scenarios\" & lstSims.SelectedItem & "\TxtInOut\Sensitivity\sensrespons.out") Then
                lstReport.Items.Add("Model output values for each run")
            End If
            If fso.FileExists(m_wsnProject & "\Scenarios\" & lstSims.SelectedItem & "\TxtInOut\Sensitivity\lathyppar.out") Then
                lstReport.Items.Add("Normalized Latin-Hypercube sampling points")
            End If
            If fso.FileExists(m_wsnProject & "\Scenarios\" & lstSims.SelectedItem & "\TxtInOut\Sensitivity\oatpar.out") Then
                lstReport.Items.Add("Normalized OAT sampling points")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns the selected caption into a file name and the analysis selection into a folder. Any
    ''' analysis other than "Auto-calibration" uses the Sensitivity folder. For example, Sim1 with
    ''' Sensitivity Analysis and "List of parameter ranks" opens
    ''' project\Scenarios\Sim1\TxtInOut\Sensitivity\sensresult.out.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Dim fileName As String
        Dim folderPath As String
        Dim oShell As New Process
        ' Each Case must match a caption added in cboAnalysis_SelectedValueChanged character for
        ' character; a caption with no Case leaves fileName empty.
        Select Case lstReport.SelectedItem
            Case "Objective functions values for each optimization run"
                fileName = "sceobjf.out"
            Case "Model output values for all simulation runs"
                fileName = "scerespons.out"
            Case "Parameter values of all simulation runs"
                fileName = "scepar.out"
            Case "Parameter values of all simulation runs and global optimization criterion"
                fileName = "sceparobj.out"
            Case "Objective function values for the good parameter sets in 'goodpar.out'"
                fileName = "uncobjf.good"
            Case "Parameter values"
                fileName = "senspar.out"
            Case "Detailed output for each optimization loop and uncertainty outputs"
                fileName = "parasolout.out"
            Case "The good parameter values"
                fileName = "goodpar.out"
            Case "The best parameter values"
                fileName = "bestpar.out"
            Case "List of parameter ranks"
                fileName = "sensresult.out"
            Case "Detailed output with mean, variance and partial sensitivities"
                fileName = "sensout.out"
            Case "Parameter values of each run"
                fileName = "senspar.out"
            Case "Value of objective function for each run"
                fileName = "sensobjf.out"
            Case "Model output values for each run"
                fileName = "sensrespons.out"
            Case "Normalized Latin-Hypercube sampling points"
                fileName = "lathyppar.out"
            Case "Normalized OAT sampling points"
                fileName = "oatpar.out"
        End Select
        If cboAnalysis.SelectedItem = "Auto-calibration" Then
            folderPath = m_wsnProject & "\Scenarios\" & lstSims.SelectedItem & "\TxtInOut\AutoCal\"
        Else
            folderPath = m_wsnProject & "\Scenarios\" & lstSims.SelectedItem & "\TxtInOut\Sensitivity\"
        End If

        ' The path is wrapped in double quotes so spaces in the project path reach Notepad as one
        ' argument. With UseShellExecute False, notepad.exe is started directly rather than
        ' through the shell. Process.Start returns without waiting for Notepad to close.
        System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo("notepad.exe", """" & folderPath + fileName & """") With {.UseShellExecute = False})

    End Sub

    ''' <summary>
    ''' OK is enabled only while a report is selected. Clearing lstReport removes the selection,
    ''' which also keeps OK disabled.
    ''' </summary>
    Private Sub lstReport_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstReport.SelectedValueChanged
        cmdOk.Enabled = (lstReport.SelectedItem IsNot Nothing)
    End Sub
    ''' <summary>
    ''' Reuses the existing help window unless it is Nothing or its noclose flag is False; in either
    ''' of those cases a new frmHelpMain is created. The window is then shown and brought forward,
    ''' and its ASPDF_WD viewer is set to page 1 each time.
    ''' </summary>
    Private Sub m_HelpItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If helpwin Is Nothing Then
            'The variable was never assigned, so assign it now
            helpwin = New frmHelpMain()
        ElseIf helpwin.noclose = False Then
            helpwin = New frmHelpMain()
        End If
        helpwin.BringToFront()
        helpwin.Show()
        helpwin.ASPDF_WD.setCurrentPage(1)
    End Sub


    ''' <summary>
    ''' Clears the context menu first so the shared help item is never added twice, since Load has
    ''' already added it once. It then re-adds the item with this form's caption and stores the
    ''' section key "SECTION_14_08".
    ''' </summary>
    Private Sub frmReports_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        Me.ContextMenu1.MenuItems.Clear()
        Me.m_strHelpItem = "Get Help: Run Reports"
        Me.m_HelpItem.Text = Me.m_strHelpItem
        Me.m_HelpItemLoc = "SECTION_14_08"
        Me.ContextMenu1.MenuItems.Add(Me.m_HelpItem)

    End Sub

    ''' <summary>
    ''' Clears noclose before closing the help window. After that, the next help click here sees
    ''' noclose False and creates a fresh frmHelpMain instead of reusing the closed one.
    ''' </summary>
    Private Sub frmReports_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Not helpwin Is Nothing Then
            helpwin.noclose = False
            helpwin.Close()
        End If
    End Sub

    Dim m_strHelpItem As String = ""
    ''' <summary>
    ''' The single MenuItem used by Load, MouseEnter and the help click handler. Its Click handler
    ''' is attached once in Load, so re-adding it to the menu does not add more handlers.
    ''' </summary>
    Dim m_HelpItem As New MenuItem
    Dim m_HelpItemLoc As String = ""

End Class
End Namespace
