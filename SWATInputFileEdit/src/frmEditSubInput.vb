' Lets the user pick a SWAT input file type and then narrow the choice step by step through
' cascading combo boxes before opening the matching editor dialog. On load it opens two Jet OLE DB
' connections, one to the database at m_wsnSwatGDB and one to the database at m_wsnOutGDB, fills
' the subbasin list from the sub table, and calls CreateLinkedAccessTable for the urban table.
' Each selection handler queries the hru table of the output database, filtered by the choices
' above it, to fill the next list down and clears the lists below. The OK button stays disabled
' until the chain required by the chosen file type is complete, and closing the form closes both
' connections and any help window.
Imports OleDb
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesGDB
Imports SWAT_InputFileGen.Module1
Imports SWAT_InputFileGen.mSwatFunctions

Namespace SWAT_InputFileEdit
    Partial Public Class frmEditSubInput
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' The dataset, adapter and command are public and are replaced by each selection handler,
        ''' so after any selection they hold that handler's query rather than the subbasin query
        ''' from load.
        ''' </summary>
        Public dsSwatInput As DataSet
        Public adpSwatInput As OleDbDataAdapter
        Public cbSwatInput As OleDbCommandBuilder
        Public cmdSwatInput As OleDbCommand

        ''' <summary>
        ''' Keeps the subbasin table filled at load; it still refers to that table after dsSwatInput
        ''' is replaced, because it holds the table itself.
        ''' </summary>
        Public tbSub As DataTable
        Private m_strHelpItem As String = ""
        ''' <summary>
        ''' One menu item is created once and re-added to the context menu; its Click handler is
        ''' attached only in the load handler, so MouseEnter can clear and re-add it without
        ''' attaching the handler again.
        ''' </summary>
        Private m_HelpItem As New MenuItem()
        Private m_HelpItemLoc As String = ""

        Private Sub frmEditSubInput_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Dim i As Integer
            Try
                m_HelpItem.Text = "Help"
                ContextMenu1.MenuItems.Add(m_HelpItem)
                AddHandler m_HelpItem.Click, AddressOf m_HelpItem_Click

                ' Both database paths come from shared module values and are joined to the Jet 4.0
                ' provider string; in this form cnSwatParam is otherwise only closed.
                cnSwatParam = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & m_wsnSwatGDB)
                cnSwatParam.Open()

                cnSwatInput = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & m_wsnOutGDB)
                cnSwatInput.Open()

                ' Rows are ordered by SUBBASIN, so they are added to the combo in ascending order.
                cmdSwatInput = New OleDbCommand("SELECT * FROM sub " & "ORDER BY SUBBASIN;", cnSwatInput)
                cmdSwatInput.CommandTimeout = 30
                adpSwatInput = New OleDbDataAdapter
                adpSwatInput.SelectCommand = cmdSwatInput
                dsSwatInput = New DataSet
                adpSwatInput.Fill(dsSwatInput, "tblSub")
                tbSub = dsSwatInput.Tables("tblSub")
                For i = 0 To tbSub.Rows.Count - 1
                    ' The raw SUBBASIN values are added as items, and the later handlers read them
                    ' back through cboSub.Text.
                    cboSub.Items.Add(tbSub.Rows(i).Item("SUBBASIN"))
                Next
                ' Runs after the subbasin list is filled, with the output connection and the
                ' parameter database path; if it throws, the catch below reports it.
                CreateLinkedAccessTable(cnSwatInput, m_wsnSwatGDB, "urban", "urban")
            Catch exp As Exception
                ' Any failure in setup, including opening either database, is only shown in a
                ' message box, and the form stays open with whatever loaded before the error.
                MsgBox(exp.Message, MsgBoxStyle.Information, "ArcSWAT")
            End Try
        End Sub

        Private Sub cboSoil_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSoil.SelectedValueChanged
            Dim i As Integer
            Dim tblSlope As DataTable

            cboSlope.Text = ""
            ' Distinct slope codes for the chosen subbasin, land use and soil; OleDb binds the ?
            ' placeholders by position, so the parameters must be added in this order.
            cmdSwatInput = New OleDbCommand("SELECT SLOPE_CD FROM hru" & " WHERE SUBBASIN = ?" & " AND LANDUSE = ?" & " AND SOIL = ? GROUP BY SLOPE_CD ORDER BY SLOPE_CD;", cnSwatInput)
            cmdSwatInput.Parameters.AddWithValue("@SUBBASIN", CInt(cboSub.Text))
            cmdSwatInput.Parameters.AddWithValue("@LANDUSE", cboLu.Text)
            cmdSwatInput.Parameters.AddWithValue("@SOIL", cboSoil.Text)
            cmdSwatInput.CommandTimeout = 30
            adpSwatInput = New OleDbDataAdapter
            adpSwatInput.SelectCommand = cmdSwatInput
            dsSwatInput = New DataSet
            adpSwatInput.Fill(dsSwatInput, "tblSlope")
            tblSlope = dsSwatInput.Tables("tblSlope")
            cboSlope.Enabled = True
            cboSlope.Items.Clear()
            For i = 0 To tblSlope.Rows.Count - 1
                cboSlope.Items.Add(tblSlope.Rows(i).Item("SLOPE_CD"))
            Next
            ' A new soil makes any earlier slope stale, so OK stays disabled until
            ' cboSlope_SelectedValueChanged enables it.
            cmdOk.Enabled = False
        End Sub

        Private Sub cboLu_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLu.SelectedValueChanged
            Dim i As Integer
            Dim tblSoil As DataTable

            cboSoil.Text = ""
            ' Same pattern one level up: distinct soils for the chosen subbasin and land use, with
            ' parameters added in placeholder order.
            cmdSwatInput = New OleDbCommand("SELECT SOIL FROM hru" & " WHERE SUBBASIN = ?" & " AND LANDUSE = ?" & " GROUP BY SOIL ORDER BY SOIL;", cnSwatInput)
            cmdSwatInput.Parameters.AddWithValue("@SUBBASIN", CInt(cboSub.Text))
            cmdSwatInput.Parameters.AddWithValue("@LANDUSE", cboLu.Text)
            cmdSwatInput.CommandTimeout = 30
            adpSwatInput = New OleDbDataAdapter
            adpSwatInput.SelectCommand = cmdSwatInput
            dsSwatInput = New DataSet
            adpSwatInput.Fill(dsSwatInput, "tblSoil")
            tblSoil = dsSwatInput.Tables("tblSoil")
            cboSoil.Enabled = True
            cboSoil.Items.Clear()
            ' Slope items are cleared too, since they depended on the previous soil.
            cboSlope.Items.Clear()
            For i = 0 To tblSoil.Rows.Count - 1
                cboSoil.Items.Add(tblSoil.Rows(i).Item("SOIL"))
            Next
            cmdOk.Enabled = False
        End Sub

        Private Sub cboSub_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSub.SelectedValueChanged
            Dim i As Integer
            Dim tblLandUse As DataTable

            cboLu.Text = ""
            cboSoil.Text = ""
            cboSlope.Text = ""
            ' Distinct land uses for the chosen subbasin; CInt turns the combo text into the
            ' SUBBASIN parameter, for example "3" becomes 3.
            cmdSwatInput = New OleDbCommand("SELECT LANDUSE FROM hru" & " WHERE SUBBASIN = ?" & " GROUP BY LANDUSE ORDER BY LANDUSE;", cnSwatInput)
            cmdSwatInput.Parameters.AddWithValue("@SUBBASIN", CInt(cboSub.Text))
            cmdSwatInput.CommandTimeout = 30
            adpSwatInput = New OleDbDataAdapter
            adpSwatInput.SelectCommand = cmdSwatInput
            dsSwatInput = New DataSet

            adpSwatInput.Fill(dsSwatInput, "tblLandUse")
            tblLandUse = dsSwatInput.Tables("tblLandUse")
            cboLu.Items.Clear()
            cboSoil.Items.Clear()
            cboSlope.Items.Clear()
            For i = 0 To tblLandUse.Rows.Count - 1
                cboLu.Items.Add(tblLandUse.Rows(i).Item("LANDUSE"))
            Next
            ' Seven file types are edited per HRU and need land use, soil and slope before OK. For
            ' example, Groundwater with subbasin 3 enables only cboLu here, and OK waits for a
            ' slope. Any other type, such as Routing, needs only the subbasin, so OK is enabled at
            ' once.
            If cboFile.Text = "Soils (.Sol)" Or cboFile.Text = "HRU (.Hru)" Or cboFile.Text = "Soil Chemical (.Chm)" Or cboFile.Text = "Groundwater (.Gw)" Or cboFile.Text = "Management (.Mgt)" Or cboFile.Text = "Operations (.Ops)" Or cboFile.Text = "Septic (.Sep)" Then
                cboLu.Enabled = True
                cboSoil.Enabled = False
                cboSlope.Enabled = False
                cmdOk.Enabled = False
            Else
                cmdOk.Enabled = True
            End If
        End Sub
        Private Sub cmdOk_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click

            ' Opens a modal editor for the selected file text; the strings must match the cboFile
            ' items exactly, and text that matches no case does nothing.
            Select Case cboFile.Text
                Case "Groundwater (.Gw)"
                    frmGwEditForm = New frmGwEdit
                    frmGwEditForm.ShowDialog()

                Case "HRU (.Hru)"
                    frmHruEditForm = New frmHruEdit
                    frmHruEditForm.ShowDialog()

                Case "Routing (.Rte)"
                    frmRteEditForm = New frmRteEdit
                    frmRteEditForm.ShowDialog()

                Case "Soils (.Sol)"
                    frmSolEditForm = New frmSolEdit
                    frmSolEditForm.ShowDialog()

                Case "Stream Water Quality (.Swq)"
                    frmSwqEditForm = New frmSwqEdit
                    frmSwqEditForm.ShowDialog()

                Case "Water Use (.Wus)"
                    frmWusEditForm = New frmWusEdit
                    frmWusEditForm.ShowDialog()

                Case "Weather (.Wgn)"
                    frmWgnEditForm = New frmWgnEdit
                    frmWgnEditForm.ShowDialog()

                Case "Subbasin (.Sub)"
                    frmSubEditForm = New frmSubEdit
                    frmSubEditForm.ShowDialog()

                Case "Soil Chemical (.Chm)"
                    frmChmEditForm = New frmChmEdit
                    frmChmEditForm.ShowDialog()

                Case "Pond (.Pnd)"
                    frmPndEditForm = New frmPndEdit
                    frmPndEditForm.ShowDialog()
                Case "Management (.Mgt)"
                    frmMgtEditForm = New frmMgtEdit
                    frmMgtEditForm.ShowDialog()

                Case "Operations (.Ops)"
                    frmOpsEditForm = New frmOpsEdit
                    frmOpsEditForm.ShowDialog()

                Case "Septic (.Sep)"
                    frmSepEditForm = New frmSepEdit
                    frmSepEditForm.ShowDialog()

                Case "Low Impact Development (.Lid)"
                    frmLIDEditForm = New frmLIDEdit
                    frmLIDEditForm.ShowDialog()

            End Select
        End Sub

        Private Sub cmdCancel_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
            ' Both connections close before the form, and the Closing handler only closes
            ' each connection when it is still open.
            cnSwatInput.Close()
            cnSwatParam.Close()
            Me.Close()
        End Sub

        Private Sub cboFile_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFile.SelectedValueChanged
            ' Re-evaluates the chain whenever the file type changes, because the new type may need
            ' more or fewer selections than the old one.
            If Not cboFile.Text = "" Then
                cboSub.Enabled = True
                ' VB's And evaluates both sides; the condition holds only when a subbasin is
                ' chosen and the type is one of the seven HRU-level types.
                If Not cboSub.Text = "" And (cboFile.Text = "Soils (.Sol)" Or cboFile.Text = "Operations (.Ops)" Or cboFile.Text = "Septic (.Sep)" Or cboFile.Text = "HRU (.Hru)" Or cboFile.Text = "Soil Chemical (.Chm)" Or cboFile.Text = "Groundwater (.Gw)" Or cboFile.Text = "Management (.Mgt)") Then
                    cboLu.Enabled = True
                    If Not cboLu.Text = "" And Not cboSoil.Text = "" And Not cboSlope.Text = "" Then
                        cmdOk.Enabled = True
                    Else
                        ' With an incomplete chain, rerunning the subbasin handler reloads the
                        ' land uses and clears soil and slope before OK is disabled.
                        cboSub_SelectedValueChanged(Nothing, Nothing)
                        cmdOk.Enabled = False
                    End If
                Else
                    ' Switching to a subbasin-level type, or having no subbasin yet, empties and
                    ' disables the three HRU lists.
                    cboLu.Text = ""
                    cboLu.Items.Clear()
                    cboLu.Enabled = False
                    cboSoil.Text = ""
                    cboSoil.Items.Clear()
                    cboSoil.Enabled = False
                    cboSlope.Text = ""
                    cboSlope.Items.Clear()
                    cboSlope.Enabled = False
                    ' For those types a subbasin alone is enough to enable OK.
                    If Not cboSub.Text = "" Then
                        cmdOk.Enabled = True
                    Else
                        cmdOk.Enabled = False
                    End If
                End If
            Else
                cboSub.Enabled = False
                cmdOk.Enabled = False
            End If
        End Sub

        Private Sub m_HelpItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)

            'open the help window
            If helpwin Is Nothing Then
                helpwin = New frmHelpMain
            ElseIf Not helpwin.noclose Then
                helpwin = New frmHelpMain
            End If
            helpwin.BringToFront()
            helpwin.Show()
            'go directly to the form
            helpwin.ASPDF_WD.setCurrentPage(1)

        End Sub

        Private Sub frmEditSubInput_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
            ' The help item is removed and re-added each time the mouse enters, with its text set
            ' to the subbasin inputs label.
            ContextMenu1.MenuItems.Clear()
            m_strHelpItem = "Get Help: Subbasin Inputs"
            m_HelpItem.Text = m_strHelpItem
            m_HelpItemLoc = "SECTION_12"
            ContextMenu1.MenuItems.Add(m_HelpItem)
        End Sub

        Private Sub cboSlope_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSlope.SelectedValueChanged
            ' Choosing a slope completes the HRU chain, so OK becomes available.
            cmdOk.Enabled = True
        End Sub

        Private Sub frmEditSubInput_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
            ' Runs for any close, including the window's close box, so the connections opened at
            ' load are released even when Cancel was not used.
            If cnSwatParam.State = ConnectionState.Open Then
                cnSwatParam.Close()
            End If

            If cnSwatInput.State = ConnectionState.Open Then
                cnSwatInput.Close()
            End If

            If Not helpwin Is Nothing Then
                'close the help window
                helpwin.noclose = False
                helpwin.Close()
            End If
        End Sub

    End Class
End Namespace
