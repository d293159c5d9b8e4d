' Lets the user define a SWAT project's HRUs and then writes them to the output geodatabase. On
' load it reads MasterProgress, creates SplitHrus and LuExempt if they are missing, and opens a
' Jet OLE DB connection to the same database. It also copies SplitHrus into a working table,
' SplitHrus_edit, and fills the combo boxes and lists from queries against uncomb. Split edits
' stay in SplitHrus_edit until Save copies them into SplitHrus, Cancel copies SplitHrus back over
' them, or closing drops the table; exemption changes go straight to LuExempt. The OK handler
' turns uncomb into the hrus table using the chosen method. It relies on the connection, dataset
' and adapters that Load sets up, so Load must run first.
Imports System.ComponentModel
Imports System.Data.Odbc
Imports OleDb
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.DataSourcesGDB


Public Class frmHRUs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One dataset shared by all handlers. It holds tblUncomb, tblEditLu, tblExempt, tblNewEx and
    ''' tblSplitLu, and each handler clears a table before refilling it.
    ''' </summary>
    Public dsSwat As DataSet
    Public adpSwat As OleDbDataAdapter
    Public cmdSwat As OleDbCommand
    ''' <summary>
    ''' Land use codes found in uncomb that have no rows in SplitHrus_edit, which are the ones
    ''' offered for a new split.
    ''' </summary>
    Public tbUncomb As DataTable
    Public adpLu As OleDbDataAdapter
    Public cmdLu As OleDbCommand
    Public tbLu As DataTable
    Public adpEditLu As OleDbDataAdapter
    Public cmdEditLu As OleDbCommand
    ''' <summary>
    ''' Land uses that already have split rows in SplitHrus_edit; they feed cboEditLu.
    ''' </summary>
    Public tbEditLu As DataTable
    ''' <summary>
    ''' Rebuilt each time a land use is chosen in either combo box, with that land use as its
    ''' parameter. cmdDelSubLu and cmdRmvLu refill the grid through it, so they always reload the
    ''' most recently chosen land use.
    ''' </summary>
    Public adpSplitLu As OleDbDataAdapter
    Public cmdSplitLu As OleDbCommand
    Public tbSplitLu As DataTable
    Public adpCrops As OleDbDataAdapter
    Public cmdCrops As OleDbCommand
    Public tbCrops As DataTable
    Public adpExempt As OleDbDataAdapter
    Public cmdExempt As OleDbCommand
    ''' <summary>
    ''' Land uses listed in LuExempt. cmdOK_Click passes their list-box copy as the exemptions for
    ''' the land use threshold.
    ''' </summary>
    Public tbExempt As DataTable
    Public adpNewEx As OleDbDataAdapter
    Public cmdNewEx As OleDbCommand
    ''' <summary>
    ''' Land uses in uncomb that are not yet in LuExempt; they feed lstAddEx.
    ''' </summary>
    Public tbNewEx As DataTable

    '' Help items, Local reference
    Private m_ParentHWND As Integer
    ''' <summary>
    ''' Caption for the context menu's single help item, set again by each MouseEnter handler.
    ''' </summary>
    Private m_strHelpItem As String
    ''' <summary>
    ''' A single menu item that is created once and re-added to ContextMenu1 whenever the menu is
    ''' rebuilt, so its Click handler is attached only once, in Load.
    ''' </summary>
    Dim m_HelpItem As New System.Windows.Forms.MenuItem
#Region " Windows Form Designer generated code "


    ''' <summary>
    ''' cmdOK_Click has no Handles clause, so its Click event is attached here. Without the
    ''' AddHandler call the OK button would do nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        AddHandler cmdOK.Click, AddressOf cmdOK_Click
    End Sub
    ''' <summary>
    ''' Help section key, set by the MouseEnter handlers.
    ''' </summary>
    Private m_HelpItemLoc As String

#End Region


    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Stores the ArcMap application in m_pApp, which cmdOK_Click later passes to
    ''' mWriteInputFiles.init. It must therefore be called before OK is pressed.
    ''' </summary>
    Sub init(ByVal pApp As ESRI.ArcGIS.Framework.IApplication)
        On Error GoTo L0
        m_pApp = pApp
        Exit Sub
L0:
        MsgBox("App:" & Err.Description)
    End Sub
    ''' <summary>
    ''' Target number of HRUs: the three threshold groups and the percent/area choice are turned
    ''' off, and the HRU count box is turned on. Splits and exemptions stay available because
    ''' cmdOK_Click applies them after ApplyTargetCount.
    ''' </summary>
    Private Sub optTargCount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optTargCount.Click
        If optTargCount.Checked = True Then
            frmHRUsForm.grpLu.Enabled = False
            frmHRUsForm.grpSoils.Enabled = False
            frmHRUsForm.grpSlope.Enabled = False
            frmHRUsForm.grpThreshold.Enabled = True
            frmHRUsForm.optPct.Enabled = False
            frmHRUsForm.optArea.Enabled = False
            frmHRUsForm.txtHruCount.Enabled = True
            frmHRUsForm.grpSplits.Enabled = True
            frmHRUsForm.grpExempt.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Multiple HRUs: turns the land use, soil and slope threshold groups back on along with the
    ''' percent/area choice, and turns off the target count box.
    ''' </summary>
    Private Sub optPerc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPerc.Click
        On Error GoTo L0
        If frmHRUsForm.optPerc.Checked = True Then
            frmHRUsForm.grpLu.Enabled = True
            frmHRUsForm.grpSoils.Enabled = True
            frmHRUsForm.grpSlope.Enabled = True
            frmHRUsForm.grpThreshold.Enabled = True
            frmHRUsForm.optPct.Enabled = True
            frmHRUsForm.optArea.Enabled = True
            frmHRUsForm.txtHruCount.Enabled = False
            frmHRUsForm.grpSplits.Enabled = True
            frmHRUsForm.grpExempt.Enabled = True
        End If
        Exit Sub
L0:
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' Dominant land use, soil and slope: cmdOK_Click uses fixed Double.MaxValue thresholds in this
    ''' mode and skips exemptions and splits, so every group that feeds those steps is turned off.
    ''' </summary>
    Private Sub optDominant_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDominant.Click
        On Error GoTo L0
        If frmHRUsForm.optDominant.Checked = True Then
            frmHRUsForm.grpLu.Enabled = False
            frmHRUsForm.grpSoils.Enabled = False
            frmHRUsForm.grpSlope.Enabled = False
            frmHRUsForm.grpThreshold.Enabled = False
            frmHRUsForm.grpSplits.Enabled = False
            frmHRUsForm.grpExempt.Enabled = False
        End If
        Exit Sub
L0:
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' Copies the slider into the text box. That raises txtLSvalue_TextChanged, which writes the
    ''' same value back to the slider; ValueChanged does not fire again because the value is
    ''' unchanged, so the two do not loop.
    ''' </summary>
    Private Sub slLS_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles slLS.ValueChanged
        On Error GoTo L0
        frmHRUsForm.txtLSvalue.Text = slLS.Value
        Exit Sub
L0:
        MsgBox(Err.Description)
    End Sub

    Private Sub slLU_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles slLU.ValueChanged
        On Error GoTo L0
        ' At the slider's top, the text shows MinMaxPercLU formatted with "0"; for example, 37
        ' gives "37". txtLUvalue_TextChanged then leaves that text as it is.
        If slLU.Value = MinMaxPercLU Then
            txtLUvalue.Text = Format(MinMaxPercLU, "0")
        Else
            frmHRUsForm.txtLUvalue.Text = slLU.Value
        End If
        Exit Sub
L0:
        MsgBox(Err.Description)
    End Sub

    Private Sub txtLSvalue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLSvalue.TextChanged
        On Error GoTo L0
        ' Val reads the leading number, so "12abc" becomes 12 and the text is rewritten to "12",
        ' which re-enters this handler once with clean text. Empty text becomes "0", and negative
        ' text is left unchanged. A value above slLS.Maximum makes the slider assignment throw,
        ' and the message at L0 is shown.
        If Val(txtLSvalue.Text) >= 0 And txtLSvalue.Text <> "" Then
            txtLSvalue.Text = Val(txtLSvalue.Text)
            slLS.Value = txtLSvalue.Text
        Else
            If txtLSvalue.Text = "" Then
                txtLSvalue.Text = "0"
            End If
        End If
        Exit Sub
L0:

        MsgBox(Err.Description, MsgBoxStyle.Information, "ArcSWAT")

    End Sub

    Private Sub txtLUvalue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLUvalue.TextChanged
        On Error GoTo L0

        If Val(txtLUvalue.Text) >= 0 And txtLUvalue.Text <> "" Then
            ' When the typed value, converted to an integer, equals MinMaxPercLU, the text is not
            ' rewritten, so the formatted maximum set by slLU_ValueChanged is kept. Only the
            ' slider is moved.
            If CInt(Val(txtLUvalue.Text)) <> MinMaxPercLU Then
                txtLUvalue.Text = Val(txtLUvalue.Text)
                slLU.Value = txtLUvalue.Text
            Else
                slLU.Value = txtLUvalue.Text
            End If

        Else
            If txtLUvalue.Text = "" Then
                txtLUvalue.Text = "0"
            End If
        End If
        Exit Sub
L0:
        MsgBox(Err.Description, MsgBoxStyle.Information, "ArcSWAT")

    End Sub

    ''' <summary>
    ''' Switches the thresholds to percentages: the unit labels are hidden and the group captions
    ''' say which area each percentage is taken over.
    ''' </summary>
    Private Sub optPct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPct.Click
        On Error GoTo L0
        If frmHRUsForm.optPct.Checked = True Then
            frmHRUsForm.slLU.Visible = True
            frmHRUsForm.slLS.Visible = True
            frmHRUsForm.slSlp.Visible = True
            Me.lblArea1.Visible = False
            Me.lblArea2.Visible = False
            Me.lblArea3.Visible = False

            Me.lblLuMin.Visible = True
            Me.lblLuMax.Visible = True
            Me.lblSoilMin.Visible = True
            Me.lblSoilMax.Visible = True
            Me.lblSlpMin.Visible = True
            Me.lblSlpMax.Visible = True

            lblArea1.Text = "%"
            lblArea2.Text = "%"
            lblArea3.Text = "%"

            frmHRUsForm.grpLu.Text = "Land use percentage (%) over subbasin area"
            frmHRUsForm.grpSoils.Text = "Soil class percentage (%) over land use area"
            frmHRUsForm.grpSlope.Text = "Slope class percentage (%) over soil area"


            ' The three values return to 0 before the slider maxima are recomputed in percent, so
            ' no threshold entered in hectares carries over as a percentage.
            txtLUvalue.Text = 0
            txtLSvalue.Text = 0
            txtSlpValue.Text = 0
            Call SetLuThresholds(True)

        End If
        Exit Sub
L0:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Switches the thresholds to hectares: the unit labels are shown, and the slider maxima are
    ''' recomputed with bPercent False.
    ''' </summary>
    Private Sub optArea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optArea.Click
        On Error GoTo L0
        If frmHRUsForm.optArea.Checked = True Then
            frmHRUsForm.slLU.Visible = True
            frmHRUsForm.slLS.Visible = True
            frmHRUsForm.slSlp.Visible = True

            Me.lblArea1.Visible = True
            Me.lblArea2.Visible = True
            Me.lblArea3.Visible = True

            Me.lblLuMin.Visible = True
            Me.lblLuMax.Visible = True
            Me.lblSoilMin.Visible = True
            Me.lblSoilMax.Visible = True
            Me.lblSlpMin.Visible = True
            Me.lblSlpMax.Visible = True

            lblArea1.Text = "hectares"
            lblArea2.Text = "hectares"
            lblArea3.Text = "hectares"

            frmHRUsForm.grpLu.Text = "Land use area over subbasin area"
            frmHRUsForm.grpSoils.Text = "Soil class area over land use area"
            frmHRUsForm.grpSlope.Text = "Slope class area over soil area"

            ' Same reset as in optPct_Click, so a percentage is not reused as a number of
            ' hectares.
            txtLUvalue.Text = 0
            txtLSvalue.Text = 0
            txtSlpValue.Text = 0
            Call SetLuThresholds(False)
        End If
        Exit Sub
L0:
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' Same slider-to-text sync as slLS_ValueChanged, for the slope threshold.
    ''' </summary>
    Private Sub slSlp_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles slSlp.ValueChanged
        On Error GoTo L0
        frmHRUsForm.txtSlpValue.Text = slSlp.Value
        Exit Sub
L0:
        MsgBox(Err.Description)
    End Sub


    ''' <summary>
    ''' Runs once when the form opens. It sets up every table, adapter and list that the other
    ''' handlers refill later, and the working table SplitHrus_edit.
    ''' </summary>
    Private Sub frmHRUs_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim i As Integer

        ' add help item to context menu
        m_HelpItem.Text = "Help"
        ContextMenu1.MenuItems.Add(m_HelpItem)
        AddHandler m_HelpItem.Click, New System.EventHandler(AddressOf m_HelpItem_Click)

        Dim pFWS As IFeatureWorkspace = openAccessWorkspace(m_wsnOutGDB)
        Dim pTbl As ITable = pFWS.OpenTable("MasterProgress")
        Dim pCursor As ICursor = pTbl.Search(Nothing, False)
        Dim pRow As IRow = pCursor.NextRow

        ' Stored in a shared variable; the HRU count read next decides whether the slider maxima
        ' are widened to 100.
        lNumberOfLUClasses = pRow.Value(pRow.Fields.FindField("NumLuClasses"))
        Dim lNumberOfHRUs As Integer
        ' Projects whose MasterProgress has no NumHRUs field get 1, which keeps the computed
        ' slider maxima.
        If pRow.Fields.FindField("NumHRUs") = -1 Then
            lNumberOfHRUs = 1
        Else
            lNumberOfHRUs = pRow.Value(pRow.Fields.FindField("NumHRUs"))
        End If

        lblArea1.Text = "%"
        lblArea2.Text = "%"
        lblArea3.Text = "%"


        ' OpenTable raises an error when a table is missing. With Resume Next, pDS stays Nothing,
        ' so a Nothing result means the table does not exist. bFullHru records that for FullHru.
        On Error Resume Next
        Dim pDS As ESRI.ArcGIS.Geodatabase.IDataset
        pDS = pFWS.OpenTable("FullHru")
        If pDS IsNot Nothing Then
            bFullHru = True
        Else
            bFullHru = False
        End If

        pDS = Nothing
        pDS = pFWS.OpenTable("SplitHrus")
        On Error GoTo L0

        ' SplitHrus holds one row per sub land use: LANDUSE and SUBLU are 4-character codes, and
        ' PERCENT is that sub land use's share of the land use.
        If pDS Is Nothing Then
            ' define the fields of SplitHrus
            Dim pFlds As IFields = New Fields
            Dim pFldsE As IFieldsEdit = pFlds
            pFldsE.FieldCount = 4

            Dim sfieldName As String
            Dim pFld As IField = New Field
            Dim pFldE As IFieldEdit = pFld
            sfieldName = "OID"
            With pFldE
                .AliasName = sfieldName
                .Name = sfieldName
                .Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeOID
            End With
            pFldsE.Field(0) = pFld

            sfieldName = "LANDUSE"
            pFld = New Field
            pFldE = pFld
            With pFldE
                .Length = 4
                .Scale = 0
                .AliasName = sfieldName
                .Name = sfieldName
                .Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString
            End With
            pFldsE.Field(1) = pFld

            sfieldName = "SUBLU"
            pFld = New Field
            pFldE = pFld
            With pFldE
                .Length = 4
                .Precision = 0
                .Scale = 0
                .AliasName = sfieldName
                .Name = sfieldName
                .Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString
            End With
            pFldsE.Field(2) = pFld

            sfieldName = "PERCENT"
            pFld = New Field
            pFldE = pFld
            With pFldE
                .Length = 20
                .Precision = 19
                .Scale = 4
                .AliasName = sfieldName
                .Name = sfieldName
                .Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
            End With
            pFldsE.Field(3) = pFld

            ' creates the new FIO
            Dim pTable1 As ITable = mSwatUtil.CreatePGDBTable(pFWS, "SplitHrus", pFlds)
        End If

        On Error Resume Next
        pDS = Nothing
        pDS = pFWS.OpenTable("LuExempt")
        On Error GoTo L0

        ' LuExempt holds only the exempt land use codes, one per row.
        If pDS Is Nothing Then
            ' define the fields of LuExempt
            Dim pFlds As IFields = New Fields
            Dim pFldsE As IFieldsEdit = pFlds
            pFldsE.FieldCount = 2

            Dim sfieldName As String
            Dim pFld As IField = New Field
            Dim pFldE As IFieldEdit = pFld
            sfieldName = "OID"
            With pFldE
                .AliasName = sfieldName
                .Name = sfieldName
                .Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeOID
            End With
            pFldsE.Field(0) = pFld

            sfieldName = "LANDUSE"
            pFld = New Field
            pFldE = pFld
            With pFldE
                .Length = 4
                .Scale = 0
                .AliasName = sfieldName
                .Name = sfieldName
                .Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString
            End With
            pFldsE.Field(1) = pFld

            ' creates the new FIO
            Dim pTable2 As ITable = mSwatUtil.CreatePGDBTable(pFWS, "LuExempt", pFlds)
        End If

        'create connection to swat input db for hru and user definition
        cnSwatInput = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & m_wsnOutGDB)
        ' The Jet provider opens m_wsnOutGDB directly, the same database the workspace above
        ' opened, so SQL here and geodatabase calls act on the same tables.
        cnSwatInput.Open()

        ' Links the crop table of m_wsnSwatGDB into this database under the name crop.
        CreateLinkedAccessTable(cnSwatInput, m_wsnSwatGDB, "crop", "crop")

        Dim strSql As String
        ' SELECT INTO creates SplitHrus_edit as a copy of SplitHrus. Jet fails this statement if
        ' the table already exists, which is why frmHRUs_Closing and cmdCancel_Click drop it
        ' first.
        strSql = "SELECT * INTO SplitHrus_edit FROM SplitHrus;"
        Dim pSQLcommand As New OleDbCommand(strSql, cnSwatInput)
        pSQLcommand.ExecuteNonQuery()

        ' A left join that keeps the uncomb land uses with no match in SplitHrus_edit; GROUP BY
        ' leaves one row per code.
        cmdSwat = New OleDbCommand("SELECT uncomb.LU_CODE FROM uncomb LEFT JOIN SplitHrus_edit ON uncomb.LU_CODE = SplitHrus_edit.LANDUSE WHERE SplitHrus_edit.LANDUSE is null GROUP BY uncomb.LU_CODE;", cnSwatInput)
        cmdSwat.CommandTimeout = 30
        adpSwat = New OleDbDataAdapter()
        adpSwat.SelectCommand = cmdSwat
        dsSwat = New DataSet()
        adpSwat.Fill(dsSwat, "tblUncomb")
        tbUncomb = dsSwat.Tables("tblUncomb")
        'add new landuses from uncomb table to cboNewLU combo box
        For i = 0 To tbUncomb.Rows.Count - 1
            cboNewLu.Items.Add(tbUncomb.Rows(i).Item("LU_CODE"))
        Next i


        ' Land uses that already have split rows, so they can be edited rather than split anew.
        cmdEditLu = New OleDbCommand("SELECT LANDUSE FROM SplitHrus_edit GROUP BY LANDUSE;", cnSwatInput)
        cmdEditLu.CommandTimeout = 30
        adpEditLu = New OleDbDataAdapter()
        adpEditLu.SelectCommand = cmdEditLu
        adpEditLu.Fill(dsSwat, "tblEditLu")
        tbEditLu = dsSwat.Tables("tblEditLu")
        'add split landuses to cboEditLu combo box
        For i = 0 To tbEditLu.Rows.Count - 1
            cboEditLu.Items.Add(tbEditLu.Rows(i).Item("LANDUSE"))
        Next i

        cmdExempt = New OleDbCommand("SELECT LANDUSE FROM LuExempt GROUP BY LANDUSE;", cnSwatInput)
        cmdExempt.CommandTimeout = 30
        adpExempt = New OleDbDataAdapter()
        adpExempt.SelectCommand = cmdExempt
        adpExempt.Fill(dsSwat, "tblExempt")
        tbExempt = dsSwat.Tables("tblExempt")
        'add exempt landuses to lstExempt list box
        For i = 0 To tbExempt.Rows.Count - 1
            lstExempt.Items.Add(tbExempt.Rows(i).Item("LANDUSE"))
        Next i

        ' The same left-join pattern against LuExempt gives the land uses that can still be made
        ' exempt.
        cmdNewEx = New OleDbCommand("SELECT uncomb.LU_CODE FROM uncomb LEFT JOIN LuExempt ON uncomb.LU_CODE = LuExempt.LANDUSE WHERE LuExempt.LANDUSE is null GROUP BY uncomb.LU_CODE;", cnSwatInput)
        cmdNewEx.CommandTimeout = 30
        adpNewEx = New OleDbDataAdapter()
        adpNewEx.SelectCommand = cmdNewEx
        adpNewEx.Fill(dsSwat, "tblNewEx")
        tbNewEx = dsSwat.Tables("tblNewEx")
        'add non-exempt landuses to lstAddEx list box
        For i = 0 To tbNewEx.Rows.Count - 1
            lstAddEx.Items.Add(tbNewEx.Rows(i).Item("LU_CODE"))
        Next i

        ' The form opens in percent mode, so the slider limits are first computed as percentages.
        Call SetLuThresholds(True)
        ' For more than 10000 HRUs, the three maxima are set to 100 in place of the limits
        ' SetLuThresholds just computed.
        If lNumberOfHRUs > 10000 Then
            lblLuMax.Text = 100
            slLU.Maximum = 100
            lblSoilMax.Text = 100
            slLS.Maximum = 100
            lblSlpMax.Text = 100
            slSlp.Maximum = 100
        End If


        ' Drops the geodatabase object references and forces a collection, so the released COM
        ' objects are freed now rather than later.
        pCursor = Nothing
        pRow = Nothing
        pTbl = Nothing
        pFWS = Nothing
        System.GC.Collect()
        Exit Sub
L0:
        MsgBox(Err.Description, MsgBoxStyle.Information, "ArcSWAT")
    End Sub



    ''' <summary>
    ''' Starts a new split. Any rows already in SplitHrus_edit for this land use are deleted first,
    ''' then one row splitting the land use into itself at 100% is inserted, so choosing the same
    ''' land use again does not duplicate rows.
    ''' </summary>
    Private Sub cboNewLu_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboNewLu.SelectedValueChanged


        Dim pSQLcommand As OleDbCommand

        'add new landuse to SplitHrus_edit by setting sublu equal to lu and percent = 100
        cboEditLu.Text = ""
        ' Called directly because it has no Handles clause; it deletes the existing rows for
        ' cboNewLu.Text.
        cboNewLu_SelectionChangeCommitted(sender, e)
        pSQLcommand = New OleDbCommand("INSERT INTO SplitHrus_edit (LANDUSE, SUBLU, [PERCENT]) Values(?, ?, 100);", cnSwatInput)
        pSQLcommand.Parameters.AddWithValue("@LANDUSE", cboNewLu.Text)
        pSQLcommand.Parameters.AddWithValue("@SUBLU", cboNewLu.Text)
        pSQLcommand.ExecuteNonQuery()


        cmdSplitLu = New OleDbCommand("SELECT LANDUSE, SUBLU, PERCENT  FROM SplitHrus_edit WHERE LANDUSE = ? ;", cnSwatInput)
        cmdSplitLu.Parameters.AddWithValue("@LANDUSE", cboNewLu.Text)
        cmdSplitLu.CommandTimeout = 30
        adpSplitLu = New OleDbDataAdapter()
        adpSplitLu.SelectCommand = cmdSplitLu
        ' Fill adds rows to an existing DataTable, so the previous land use's rows are cleared
        ' first. Otherwise they would stay in the grid.
        If dsSwat.Tables.Contains("tblSplitLu") Then
            dsSwat.Tables("tblSplitLu").Clear()
        End If
        adpSplitLu.Fill(dsSwat, "tblSplitLu")
        tbSplitLu = dsSwat.Tables("tblSplitLu")

        dgLuSplit.SetDataBinding(dsSwat, "tblSplitLu")

        dgLuSplit.Refresh()

    End Sub

    ''' <summary>
    ''' Sub land uses can be added only while a land use is chosen in one of the combo boxes;
    ''' frmSelLu is shown modally.
    ''' </summary>
    Private Sub cmdAddSubLu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddSubLu.Click
        If cboNewLu.Text = "" And cboEditLu.Text = "" Then
            MsgBox("You must first select and new landuse to split or a split landuse to edit.", MsgBoxStyle.Information, "ArcSWAT")
        Else
            frmSelLuForm = New frmSelLu
            frmSelLuForm.ShowDialog()
        End If

    End Sub

    'delete sub landuse from table, update dsSwat and update dataset
    Private Sub cmdDelSubLu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelSubLu.Click
        'to delete rows

        Dim strSQL As String
        ' The statement text is assigned inside the loop, once the current row is found, and
        ' applied to the command just before it runs.
        Dim pSQLcommand As New OleDbCommand(strSQL, cnSwatInput)
        Dim i As Integer

        If cboNewLu.Text = "" And cboEditLu.Text = "" Then
            MsgBox("There is no current sub-landuse to delete.", MsgBoxStyle.Information, "ArcSWAT")
            Exit Sub
        End If

        Dim nRows As Integer
        nRows = tbSplitLu.Rows.Count
        ' Only the row at CurrentRowIndex supplies the delete parameters.
        For i = 0 To nRows - 1
            If dgLuSplit.CurrentRowIndex = i Then
                strSQL = "DELETE FROM SplitHrus_edit WHERE LANDUSE = ? AND SUBLU = ? AND PERCENT = ? ;"
                pSQLcommand.Parameters.Clear()
                pSQLcommand.Parameters.AddWithValue("@LANDUSE", dgLuSplit.Item(i, 0))
                pSQLcommand.Parameters.AddWithValue("@SUBLU", dgLuSplit.Item(i, 1))
                ' PERCENT is read from the row's Original version, the value loaded from
                ' SplitHrus_edit. A percent typed in the grid but not saved changes only the
                ' current version and would no longer match the stored row.
                pSQLcommand.Parameters.AddWithValue("@PERCENT", dsSwat.Tables("tblSplitLu").Rows(i).Item("PERCENT", DataRowVersion.Original))
            End If
        Next i


        pSQLcommand.CommandText = strSQL
        pSQLcommand.ExecuteNonQuery()

        ' Refilling the grid from SplitHrus_edit would lose percent edits that are typed but not
        ' saved, so they are copied here first, skipping the deleted row.
        Dim percs(nRows) As Double
        Dim j As Integer
        'get percentages to refill datagrid
        j = 0
        ' Collects the percents of the rows that are kept. With 3 rows and the current row 1,
        ' percs(0) gets row 0, percs(1) gets row 2, and j ends at 2.
        For i = 0 To nRows - 1
            If dgLuSplit.CurrentRowIndex <> i Then
                percs(j) = LULSvariables.frmHRUsForm.dgLuSplit.Item(i, 2)
                j = j + 1
            End If
        Next i

        LULSvariables.frmHRUsForm.dsSwat.Tables("tblSplitLu").Clear()
        ' Refills through adpSplitLu, whose parameter is the land use most recently chosen in
        ' either combo box.
        LULSvariables.frmHRUsForm.adpSplitLu.Fill(LULSvariables.frmHRUsForm.dsSwat, "tblSplitLu")
        LULSvariables.frmHRUsForm.tbSplitLu = LULSvariables.frmHRUsForm.dsSwat.Tables("tblSplitLu")
        LULSvariables.frmHRUsForm.dgLuSplit.Refresh()

        ' Writes the kept percents back into the refilled grid by position, so unsaved edits
        ' survive the reload.
        For i = 0 To j - 1
            LULSvariables.frmHRUsForm.dgLuSplit.Item(i, 2) = percs(i)
        Next i


    End Sub

    ''' <summary>
    ''' Writes the grid's percents into SplitHrus_edit and then replaces SplitHrus with that table.
    ''' This is the only step that makes split edits permanent.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click

        Dim strSQL As String
        Dim pSQLcommand As New OleDbCommand(strSQL, cnSwatInput)
        Dim i As Integer

        'update SplitHrus_edit with values from datagrid based on landuse, sublu and percent values 
        'if there is data in the datagrid
        If dgLuSplit.VisibleRowCount > 1 Then
            Dim dblPct As Double
            dblPct = 0
            For i = 0 To tbSplitLu.Rows.Count - 1
                dblPct = dblPct + dgLuSplit.Item(i, 2)
            Next i
            If Math.Abs(dblPct - 100) > 0.1 Then
                MsgBox("The Sub-Landuse percentages must add up to 100", MsgBoxStyle.Information, "ArcSWAT")
                Exit Sub
            End If
        End If

        ' Each grid row updates the stored row with the same land use and sub land use, so every
        ' LANDUSE/SUBLU pair is treated as one row.
        For i = 0 To tbSplitLu.Rows.Count - 1
            strSQL = "UPDATE SplitHrus_edit SET [PERCENT] = ? WHERE LANDUSE = ? AND SUBLU = ? ;"

            pSQLcommand.CommandText = strSQL
            pSQLcommand.Parameters.Clear()
            pSQLcommand.Parameters.AddWithValue("@PERCENT", dgLuSplit.Item(i, 2))
            pSQLcommand.Parameters.AddWithValue("@LANDUSE", dgLuSplit.Item(i, 0))
            pSQLcommand.Parameters.AddWithValue("@SUBLU", dgLuSplit.Item(i, 1))
            pSQLcommand.ExecuteNonQuery()

        Next i

        'delete landuse from tables and re-add
        DeleteAccessTable("SplitHrus", m_wsnOutGDB)

        'update splitHRUs from the splithrus_edit table
        strSQL = "SELECT * INTO SplitHrus FROM SplitHrus_edit;"

        ' Recreates SplitHrus from the working table. The old SplitHrus is deleted just before,
        ' because SELECT INTO fails when its target exists.
        pSQLcommand = New OleDbCommand(strSQL, cnSwatInput)
        pSQLcommand.CommandText = strSQL
        pSQLcommand.ExecuteNonQuery()

        'empty datagrid
        dsSwat.Tables("tblSplitLu").Clear()
        dgLuSplit.Refresh()


        'refill uncomb table and cboNewLu with landuses from split hrus missing landuse classes 
        cmdSwat = New OleDbCommand("SELECT uncomb.LU_CODE FROM uncomb LEFT JOIN SplitHrus_edit ON uncomb.LU_CODE = SplitHrus_edit.LANDUSE WHERE SplitHrus_edit.LANDUSE is null GROUP BY uncomb.LU_CODE;", cnSwatInput)
        cmdSwat.CommandTimeout = 30

        ' The adapter created in Load is reused with a new command. The refill means a land use
        ' whose split was saved drops out of cboNewLu and appears in cboEditLu.
        adpSwat.SelectCommand = cmdSwat
        dsSwat.Tables("tblUncomb").Clear()
        adpSwat.Fill(dsSwat, "tblUncomb")
        tbUncomb = dsSwat.Tables("tblUncomb")

        'transfer landuse from tbUncomb to cboNewLU
        cboNewLu.Items.Clear()
        cboNewLu.Text = ""
        For i = 0 To tbUncomb.Rows.Count - 1
            cboNewLu.Items.Add(tbUncomb.Rows(i).Item("LU_CODE"))
        Next i

        'refill edit table with the split landuses
        dsSwat.Tables("tblEditLu").Clear()
        adpEditLu.Fill(dsSwat, "tblEditLu")
        tbEditLu = dsSwat.Tables("tblEditLu")

        'transfer landuse from tbEditLu to cboEditLu
        cboEditLu.Items.Clear()
        cboEditLu.Text = ""
        For i = 0 To tbEditLu.Rows.Count - 1
            cboEditLu.Items.Add(tbEditLu.Rows(i).Item("LANDUSE"))
        Next i

        MsgBox("Edits Saved!", MsgBoxStyle.Information, "ArcSWAT")

    End Sub


    Private Sub dgLuSplit_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgLuSplit.CurrentCellChanged


    End Sub

    ''' <summary>
    ''' Drops SplitHrus_edit so the next Load can create it again with SELECT INTO; any split edits
    ''' not saved are lost here. The connection opened in Load is closed.
    ''' </summary>
    Private Sub frmHRUs_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        DeleteAccessTable("SplitHrus_edit", m_wsnOutGDB)

        ' Close ArcSWAT_input database connection
        cnSwatInput.Close()

        ' The help window's noclose flag is cleared before it is closed; m_HelpItem_Click creates
        ' a new window whenever this flag is False.
        If helpwin IsNot Nothing Then
            helpwin.noclose = False
            helpwin.Close()
        End If

    End Sub
    ''' <summary>
    ''' Loads the chosen land use's existing split into the grid. cboNewLu is cleared so cmdRmvLu
    ''' and cmdDelSubLu act on cboEditLu's land use.
    ''' </summary>
    Private Sub cboEditLu_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboEditLu.SelectedValueChanged

        ' clear new landuse combo
        cboEditLu_SelectionChangeCommitted(sender, e)
        cboNewLu.Text = ""

        'get sublus percents for selected landuse to show in datagrid
        cmdSplitLu = New OleDbCommand("SELECT LANDUSE, SUBLU, PERCENT  FROM SplitHrus_edit WHERE LANDUSE = ? ;", cnSwatInput)
        cmdSplitLu.Parameters.AddWithValue("@LANDUSE", cboEditLu.Text)
        cmdSplitLu.CommandTimeout = 30
        adpSplitLu = New OleDbDataAdapter()
        adpSplitLu.SelectCommand = cmdSplitLu
        If dsSwat.Tables.Contains("tblSplitLu") Then
            dsSwat.Tables("tblSplitLu").Clear()
        End If
        adpSplitLu.Fill(dsSwat, "tblSplitLu")
        tbSplitLu = dsSwat.Tables("tblSplitLu")

        dgLuSplit.SetDataBinding(dsSwat, "tblSplitLu")

        dgLuSplit.Refresh()

    End Sub

    ''' <summary>
    ''' Removes every SplitHrus_edit row of the current land use, preferring cboEditLu's choice.
    ''' SplitHrus changes only on Save, so Cancel can still restore the rows.
    ''' </summary>
    Private Sub cmdRmvLu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRmvLu.Click
        'to delete rows

        Dim strSQL As String
        Dim pSQLcommand As New OleDbCommand(strSQL, cnSwatInput)
        Dim i As Integer

        If cboNewLu.Text = "" And cboEditLu.Text = "" Then
            MsgBox("There is no current landuse to remove.", MsgBoxStyle.Information, "ArcSWAT")
            Exit Sub
        End If

        strSQL = "DELETE FROM SplitHrus_edit WHERE LANDUSE = ? ;"
        If cboEditLu.Text <> "" Then
            pSQLcommand.Parameters.AddWithValue("@LANDUSE", cboEditLu.Text)
        Else
            pSQLcommand.Parameters.AddWithValue("@LANDUSE", cboNewLu.Text)
        End If

        pSQLcommand.CommandText = strSQL
        pSQLcommand.ExecuteNonQuery()

        'empty datagrid
        dsSwat.Tables("tblSplitLu").Clear()
        ' adpSplitLu still filters by the removed land use, so this refill leaves the grid empty.
        adpSplitLu.Fill(dsSwat, "tblSplitLu")
        tbSplitLu = dsSwat.Tables("tblSplitLu")
        dgLuSplit.Refresh()

        'refill uncomb table and cboNewLu with landuses from split hrus missing landuse classes 

        dsSwat.Tables("tblUncomb").Clear()
        ' Refreshes both combo boxes: the removed land use has no split rows left, so it returns
        ' to cboNewLu and leaves cboEditLu.
        adpSwat.Fill(dsSwat, "tblUncomb")
        tbUncomb = dsSwat.Tables("tblUncomb")

        'transfer landuse from tbUncomb to cboNewLU
        cboNewLu.Items.Clear()
        cboNewLu.Text = ""
        For i = 0 To tbUncomb.Rows.Count - 1
            cboNewLu.Items.Add(tbUncomb.Rows(i).Item("LU_CODE"))
        Next i

        'refill edit table with the split landuses

        dsSwat.Tables("tblEditLu").Clear()
        adpEditLu.Fill(dsSwat, "tblEditLu")
        tbEditLu = dsSwat.Tables("tblEditLu")

        'transfer landuse from tbEditLu to cboEditLu
        cboEditLu.Items.Clear()
        cboEditLu.Text = ""
        For i = 0 To tbEditLu.Rows.Count - 1
            cboEditLu.Items.Add(tbEditLu.Rows(i).Item("LANDUSE"))
        Next i
    End Sub

    ''' <summary>
    ''' Not attached to any event; cboNewLu_SelectedValueChanged calls it directly. Empty text
    ''' returns without touching the database, and otherwise every row of that land use is deleted.
    ''' </summary>
    Private Sub cboNewLu_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strSQL As String
        Dim pSQLcommand As OleDbCommand

        If cboNewLu.Text = "" Then
            Exit Sub
        End If
        pSQLcommand = New OleDbCommand(strSQL, cnSwatInput)
        strSQL = "DELETE FROM SplitHrus_edit WHERE LANDUSE = ? ;"

        pSQLcommand.CommandText = strSQL
        pSQLcommand.Parameters.AddWithValue("@LANDUSE", cboNewLu.Text)
        pSQLcommand.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Also called directly, from cboEditLu_SelectedValueChanged. It acts on cboNewLu's text and
    ''' does nothing when that text is empty.
    ''' </summary>
    Private Sub cboEditLu_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strSQL As String
        Dim pSQLcommand As OleDbCommand

        If cboNewLu.Text = "" Then
            Exit Sub
        End If
        pSQLcommand = New OleDbCommand(strSQL, cnSwatInput)
        strSQL = "DELETE FROM SplitHrus_edit WHERE LANDUSE = ? ;"

        pSQLcommand.CommandText = strSQL
        pSQLcommand.Parameters.AddWithValue("@LANDUSE", cboNewLu.Text)
        pSQLcommand.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Throws away all split edits since the last Save, for every land use and not only the one
    ''' shown. It does this by rebuilding SplitHrus_edit from SplitHrus.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Dim strSQL As String
        Dim pSQLcommand As OleDbCommand
        Dim i As Integer

        If cboNewLu.Text = "" And cboEditLu.Text = "" Then
            MsgBox("There is not a current split landuse being edited.", MsgBoxStyle.Information, "ArcSWAT")
            Exit Sub
        End If

        ' The working table is dropped before SELECT INTO recreates it, because Jet refuses to
        ' create a table that exists.
        DeleteAccessTable("SplitHrus_edit", m_wsnOutGDB)
        strSQL = "SELECT * INTO SplitHrus_edit FROM SplitHrus;"

        pSQLcommand = New OleDbCommand(strSQL, cnSwatInput)
        pSQLcommand.ExecuteNonQuery()

        'empty datagrid
        dsSwat.Tables("tblSplitLu").Clear()
        dgLuSplit.Refresh()
        'refill uncomb table and cboNewLu with landuses from split hrus missing landuse classes 

        dsSwat.Tables("tblUncomb").Clear()
        adpSwat.Fill(dsSwat, "tblUncomb")
        tbUncomb = dsSwat.Tables("tblUncomb")

        'transfer landuse from tbUncomb to cboNewLU
        cboNewLu.Items.Clear()
        cboNewLu.Text = ""
        For i = 0 To tbUncomb.Rows.Count - 1
            cboNewLu.Items.Add(tbUncomb.Rows(i).Item("LU_CODE"))
        Next i

        'refill edit table with the split landuses

        dsSwat.Tables("tblEditLu").Clear()
        adpEditLu.Fill(dsSwat, "tblEditLu")
        tbEditLu = dsSwat.Tables("tblEditLu")

        'transfer landuse from tbEditLu to cboEditLu
        cboEditLu.Items.Clear()
        cboEditLu.Text = ""
        For i = 0 To tbEditLu.Rows.Count - 1
            cboEditLu.Items.Add(tbEditLu.Rows(i).Item("LANDUSE"))
        Next i
    End Sub

    ''' <summary>
    ''' Deletes all selected exempt land uses with a single statement, then rebuilds both exemption
    ''' lists from the database.
    ''' </summary>
    Private Sub cmdDelExempt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelExempt.Click

        Dim strSQL As String
        Dim pSQLcommand As OleDbCommand
        Dim i As Integer

        pSQLcommand = New OleDbCommand(strSQL, cnSwatInput)
        strSQL = "DELETE FROM LuExempt WHERE "
        'delete all selected landuses from exempt table
        For i = 0 To lstExempt.SelectedItems.Count - 1
            If i = 0 Then
                strSQL = strSQL & "LANDUSE = ?"
            Else
                strSQL = strSQL & " OR LANDUSE = ?"
            End If
            pSQLcommand.Parameters.AddWithValue("@LANDUSE" & i, lstExempt.SelectedItems(i))
        Next i
        strSQL = strSQL & ";"

        pSQLcommand.CommandText = strSQL
        pSQLcommand.ExecuteNonQuery()

        'refill list with exempt landuse classes 
        cmdExempt = New OleDbCommand("SELECT LANDUSE FROM LuExempt GROUP BY LANDUSE;", cnSwatInput)
        cmdExempt.CommandTimeout = 30
        adpExempt = New OleDbDataAdapter()
        adpExempt.SelectCommand = cmdExempt
        dsSwat.Tables("tblExempt").Clear()
        adpExempt.Fill(dsSwat, "tblExempt")
        tbExempt = dsSwat.Tables("tblExempt")
        lstExempt.Items.Clear()
        'add exempt landuses to lstExempt list box
        For i = 0 To tbExempt.Rows.Count - 1
            lstExempt.Items.Add(tbExempt.Rows(i).Item("LANDUSE"))
        Next i

        'fill list box so useer can add back landuse
        cmdNewEx = New OleDbCommand("SELECT uncomb.LU_CODE FROM uncomb LEFT JOIN LuExempt ON uncomb.LU_CODE = LuExempt.LANDUSE WHERE LuExempt.LANDUSE is null GROUP BY uncomb.LU_CODE;", cnSwatInput)
        cmdNewEx.CommandTimeout = 30
        adpNewEx = New OleDbDataAdapter()
        adpNewEx.SelectCommand = cmdNewEx
        dsSwat.Tables("tblNewEx").Clear()
        adpNewEx.Fill(dsSwat, "tblNewEx")
        tbNewEx = dsSwat.Tables("tblNewEx")
        lstAddEx.Items.Clear()
        'add non-exempt landuses to lstAddEx list box
        For i = 0 To tbNewEx.Rows.Count - 1
            lstAddEx.Items.Add(tbNewEx.Rows(i).Item("LU_CODE"))
        Next i

        ' The rebuilt list has no selection, so the button is turned off until
        ' lstExempt_SelectedValueChanged sees a new one.
        cmdDelExempt.Enabled = False

    End Sub

    ''' <summary>
    ''' Same parse-and-sync rules as txtLSvalue_TextChanged, for the slope threshold.
    ''' </summary>
    Private Sub txtSlpValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSlpValue.TextChanged
        On Error GoTo L0
        If Val(txtSlpValue.Text) >= 0 And txtSlpValue.Text <> "" Then
            txtSlpValue.Text = Val(txtSlpValue.Text)
            slSlp.Value = txtSlpValue.Text
        Else
            If txtSlpValue.Text = "" Then
                txtSlpValue.Text = "0"
            End If
        End If
        Exit Sub
L0:
        MsgBox(Err.Description, MsgBoxStyle.Information, "ArcSWAT")
    End Sub

    ''' <summary>
    ''' Reuses the help window while its noclose flag is True and creates a new one otherwise, which
    ''' covers a window already closed by frmHRUs_Closing. It always opens at page 1.
    ''' </summary>
    Private Sub m_HelpItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' if help window not yet created, create new instance
        If helpwin Is Nothing Then
            helpwin = New frmHelpMain()
        Else
            If helpwin.noclose = False Then
                helpwin = New frmHelpMain()
            End If
        End If

        ' bring to front and show
        helpwin.BringToFront()
        helpwin.Show()
        helpwin.ASPDF_WD.setCurrentPage(1)

    End Sub

    ''' <summary>
    ''' Each MouseEnter handler clears the context menu and re-adds the same item with the HRU
    ''' Definition caption and section key.
    ''' </summary>
    Private Sub frmHRUs_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        'set help menu item and help file item

        ContextMenu1.MenuItems.Clear()
        m_strHelpItem = "Get Help: HRU Definition"
        m_HelpItem.Text = m_strHelpItem
        m_HelpItemLoc = "SECTION_06_02"
        ContextMenu1.MenuItems.Add(m_HelpItem)
    End Sub

    Private Sub tpSplit_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tpSplit.MouseEnter
        'set help menu item and help file item

        ContextMenu1.MenuItems.Clear()
        m_strHelpItem = "Get Help: HRU Definition"
        m_HelpItem.Text = m_strHelpItem
        m_HelpItemLoc = "SECTION_06_02"
        ContextMenu1.MenuItems.Add(m_HelpItem)

    End Sub

    Private Sub tpThresh_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tpThresh.MouseEnter
        'set help menu item and help file item

        ContextMenu1.MenuItems.Clear()
        m_strHelpItem = "Get Help: HRU Definition"
        m_HelpItem.Text = m_strHelpItem
        m_HelpItemLoc = "SECTION_06_02"
        ContextMenu1.MenuItems.Add(m_HelpItem)

    End Sub


    Private Sub optDom2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDom2.Click
        On Error GoTo L0
        If optDom2.Checked = True Then
            frmHRUsForm.grpLu.Enabled = False
            frmHRUsForm.grpSoils.Enabled = False
            frmHRUsForm.grpSlope.Enabled = False
            frmHRUsForm.grpThreshold.Enabled = False
            frmHRUsForm.grpSplits.Enabled = False
            frmHRUsForm.grpExempt.Enabled = False
        End If
        Exit Sub
L0:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Inserts one LuExempt row per selected land use. The refill below then moves those land uses
    ''' from lstAddEx to lstExempt, because the lstAddEx query leaves out anything in LuExempt.
    ''' </summary>
    Private Sub cmdAddEx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddEx.Click
        Dim pSQLcommand As OleDbCommand
        Dim i As Integer

        For i = 0 To lstAddEx.SelectedItems.Count - 1
            pSQLcommand = New OleDbCommand("INSERT INTO LuExempt (LANDUSE) Values( ?);", cnSwatInput)
            pSQLcommand.Parameters.AddWithValue("@LANDUSE", lstAddEx.SelectedItems(i))
            pSQLcommand.ExecuteNonQuery()
        Next i

        cmdExempt = New OleDbCommand("SELECT LANDUSE FROM LuExempt GROUP BY LANDUSE;", cnSwatInput)
        cmdExempt.CommandTimeout = 30
        adpExempt = New OleDbDataAdapter()
        adpExempt.SelectCommand = cmdExempt
        dsSwat.Tables("tblExempt").Clear()
        adpExempt.Fill(dsSwat, "tblExempt")
        tbExempt = dsSwat.Tables("tblExempt")
        lstExempt.Items.Clear()
        'add exempt landuses to lstExempt list box
        For i = 0 To tbExempt.Rows.Count - 1
            lstExempt.Items.Add(tbExempt.Rows(i).Item("LANDUSE"))
        Next i

        'fill list box so useer can add back landuse
        cmdNewEx = New OleDbCommand("SELECT uncomb.LU_CODE FROM uncomb LEFT JOIN LuExempt ON uncomb.LU_CODE = LuExempt.LANDUSE WHERE LuExempt.LANDUSE is null GROUP BY uncomb.LU_CODE;", cnSwatInput)
        cmdNewEx.CommandTimeout = 30
        adpNewEx = New OleDbDataAdapter()
        adpNewEx.SelectCommand = cmdNewEx
        dsSwat.Tables("tblNewEx").Clear()
        adpNewEx.Fill(dsSwat, "tblNewEx")
        tbNewEx = dsSwat.Tables("tblNewEx")
        lstAddEx.Items.Clear()
        'add non-exempt landuses to lstAddEx list box
        For i = 0 To tbNewEx.Rows.Count - 1
            lstAddEx.Items.Add(tbNewEx.Rows(i).Item("LU_CODE"))
        Next i

        cmdAddEx.Enabled = False


    End Sub

    ''' <summary>
    ''' Delete is possible only with a selection, so cmdDelExempt_Click never builds a WHERE clause
    ''' without conditions.
    ''' </summary>
    Private Sub lstExempt_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstExempt.SelectedValueChanged
        If lstExempt.SelectedItems.Count >= 1 Then
            cmdDelExempt.Enabled = True
        Else
            cmdDelExempt.Enabled = False
        End If
    End Sub

    Private Sub lstAddEx_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAddEx.SelectedValueChanged
        If lstAddEx.SelectedItems.Count >= 1 Then
            cmdAddEx.Enabled = True
        Else
            cmdAddEx.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Builds the 9-character HRU_GIS code: the subbasin number padded with leading zeros to 5
    ''' digits, then the HRU number padded to 4. For "12" and "3" the result is "000120003". An
    ''' empty or over-long argument falls to Case Else, shows a message and returns Nothing, since
    ''' no value is assigned.
    ''' </summary>
    Public Function sStringFnameHRUs(ByVal sSub As String, ByVal sHRU As String)
        Dim lenSub As Integer
        Dim lenHru As Integer
        Dim sSubbasin As String = ""
        Dim sHruSt As String = ""

        lenSub = Len(sSub)
        Select Case lenSub
            Case 1
                sSubbasin = "0000" + sSub
            Case 2
                sSubbasin = "000" + sSub
            Case 3
                sSubbasin = "00" + sSub
            Case 4
                sSubbasin = "0" + sSub
            Case 5
                sSubbasin = "" + sSub
            Case Else
                MsgBox("Not allowed " + sSub + " subbasins", MsgBoxStyle.Critical, "ERROR")
                GoTo GetOut
        End Select
        lenHru = Len(sHRU)
        Select Case lenHru
            Case 1
                sHruSt = "000" + sHRU
            Case 2
                sHruSt = "00" + sHRU
            Case 3
                sHruSt = "0" + sHRU
            Case 4
                sHruSt = "" + sHRU
            Case Else
                MsgBox("Not allowed " + sHRU + " HRUs", MsgBoxStyle.Critical, "ERROR")
                GoTo GetOut
        End Select

        sStringFnameHRUs = sSubbasin + sHruSt
        '' sStringFname 90000101.mgt 
        Exit Function
GetOut:
    End Function

    ''' <summary>
    ''' Builds a table named strName with OID, a SUBBASIN double and one double field per LU_CODE
    ''' row in tbLu, named after the code. The field count is therefore the row count plus two.
    ''' </summary>
    Private Sub MakeLusoTable(ByRef strName As String, ByRef tbLu As DataTable, ByRef pFWS As IFeatureWorkspace)
        ' define the fields of LuSoilArea
        Dim pFlds As IFields = New Fields
        Dim pFldsE As IFieldsEdit = pFlds
        Dim i As Integer
        pFldsE.FieldCount = tbLu.Rows.Count + 2

        Dim sfieldName As String
        Dim pFld As IField = New Field
        Dim pFldE As IFieldEdit = pFld
        sfieldName = "OID"
        With pFldE
            .AliasName = sfieldName
            .Name = sfieldName
            .Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeOID
        End With
        pFldsE.Field(0) = pFld

        sfieldName = "SUBBASIN"
        pFld = New Field
        pFldE = pFld
        With pFldE
            .Length = 11
            .Precision = 11
            .Scale = 0
            .AliasName = sfieldName
            .Name = sfieldName
            .Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
        End With
        pFldsE.Field(1) = pFld

        For i = 0 To tbLu.Rows.Count - 1
            sfieldName = tbLu.Rows(i).Item("LU_CODE")
            pFld = New Field
            pFldE = pFld
            With pFldE
                .Length = 30
                .AliasName = sfieldName
                .Name = sfieldName
                .Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
            End With
            pFldsE.Field(i + 2) = pFld
        Next i

        ' creates the new FIO
        Dim pTable1 As ITable = mSwatUtil.CreatePGDBTable(pFWS, strName, pFlds)
    End Sub

    ''' <summary>
    ''' The upper limits of the three threshold sliders, in percent (bPercent) or in hectares: the
    ''' largest land use threshold that leaves a land use in every subbasin of the overlay (uncomb),
    ''' kept in MinMaxPercLU; likewise a soil in every land use of a subbasin and a slope class in
    ''' every soil of a land use.
    ''' </summary>
    Private Sub SetLuThresholds(ByVal bPercent As Boolean)
        ' Math.Floor keeps each slider limit at or below the computed limit. A limit of 37.8
        ' becomes 37 rather than being rounded up to 38 when the Double is stored in the Integer
        ' Maximum.
        On Error GoTo L0
        Dim tbHru As DataTable = UncombTable(cnSwatInput)

        MinMaxPercLU = Math.Floor(MinMaxClass(tbHru, New String() {"SUBBASIN"}, New String() {"LU"}, bPercent))
        slLU.Maximum = MinMaxPercLU
        lblLuMax.Text = slLU.Maximum
        slLS.Maximum = Math.Floor(MinMaxClass(tbHru, New String() {"SUBBASIN", "LU"}, New String() {"SOIL"}, bPercent))
        lblSoilMax.Text = slLS.Maximum
        slSlp.Maximum = Math.Floor(MinMaxClass(tbHru, New String() {"SUBBASIN", "LU", "SOIL"}, New String() {"SLP"}, bPercent))
        lblSlpMax.Text = slSlp.Maximum
        Exit Sub
L0:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' "Create HRUs": the overlay's combinations (uncomb) chosen per subbasin by the HRU definition
    ''' give the table hrus (one row per HRU), the HRU report when chkWriteReport is checked, and
    ''' the delineation's reservoirs, point sources and inlets as the tables res, pp and ppi with their
    ''' files, and MasterProgress NumHRUs and DoneSoilLand = 1. Thresholds, exemptions and then the land use
    ''' splits apply to Multiple HRUs and to a target number of HRUs.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim tbHru As DataTable
        Dim dicSub As Dictionary(Of String, Double)
        ' Exemptions come from the list box, which each add or delete rebuilds from LuExempt, so
        ' the two hold the same codes.
        Dim colExempt As New List(Of String)
        Dim pSQLcommand As OleDbCommand
        Dim adpHru As New OleDbDataAdapter
        Dim dsHru As New DataSet
        Dim pRow As DataRow
        Dim sDefinition As String
        Dim sSub As String = ""
        Dim lHru, i As Integer

        Try
            Me.Cursor = Cursors.WaitCursor
            tbHru = UncombTable(cnSwatInput)
            dicSub = SubbasinAreas(tbHru)
            For i = 0 To lstExempt.Items.Count - 1
                colExempt.Add(lstExempt.Items(i))
            Next i
            ' Splits are read from SplitHrus, not SplitHrus_edit, so split edits that were not
            ' saved are not applied.
            adpHru.SelectCommand = New OleDbCommand("SELECT LANDUSE, SUBLU, PERCENT FROM SplitHrus;", cnSwatInput)
            adpHru.Fill(dsHru, "tblSplit")

            If optDom2.Checked Then
                sDefinition = optDom2.Text
                ' The combined land use, soil and slope class is thresholded once per subbasin,
                ' with no exemptions.
                ApplyThreshold(tbHru, New String() {"SUBBASIN"}, New String() {"LU", "SOIL", "SLP"}, Double.MaxValue, True, Nothing)
            ElseIf optDominant.Checked Then
                sDefinition = optDominant.Text
                ' The three calls run at the subbasin, land use and soil levels in that order,
                ' each with the same unbounded threshold in percent mode and no exemptions.
                ApplyThreshold(tbHru, New String() {"SUBBASIN"}, New String() {"LU"}, Double.MaxValue, True, Nothing)
                ApplyThreshold(tbHru, New String() {"SUBBASIN", "LU"}, New String() {"SOIL"}, Double.MaxValue, True, Nothing)
                ApplyThreshold(tbHru, New String() {"SUBBASIN", "LU", "SOIL"}, New String() {"SLP"}, Double.MaxValue, True, Nothing)
            Else
                If optTargCount.Checked Then
                    ' Val gives 0 for text that does not start with a number, and that 0 is passed
                    ' on as the target count.
                    sDefinition = optTargCount.Text & ": " & Val(txtHruCount.Text)
                    ApplyTargetCount(tbHru, Val(txtHruCount.Text), dicSub, colExempt)
                Else
                    sDefinition = optPerc.Text & ", thresholds (" & IIf(optPct.Checked, "%", "ha") & "): land use " & slLU.Value & ", soil " & slLS.Value & ", slope " & slSlp.Value
                    ' Exemptions are passed only at the land use level; the soil and slope
                    ' thresholds receive Nothing. The percent/area choice is passed as a flag to
                    ' all three calls.
                    ApplyThreshold(tbHru, New String() {"SUBBASIN"}, New String() {"LU"}, slLU.Value, optPct.Checked, colExempt)
                    ApplyThreshold(tbHru, New String() {"SUBBASIN", "LU"}, New String() {"SOIL"}, slLS.Value, optPct.Checked, Nothing)
                    ApplyThreshold(tbHru, New String() {"SUBBASIN", "LU", "SOIL"}, New String() {"SLP"}, slSlp.Value, optPct.Checked, Nothing)
                End If
                ' sDefinition is built only for the report header, listing the method, thresholds,
                ' exemptions and each split as LANDUSE>SUBLU percent.
                sDefinition = sDefinition & vbCrLf & "Land use threshold exemptions: " & String.Join(", ", colExempt.ToArray())
                sDefinition = sDefinition & vbCrLf & "Land use splits:"
                For Each pRow In dsHru.Tables("tblSplit").Rows
                    sDefinition = sDefinition & " " & pRow("LANDUSE") & ">" & pRow("SUBLU") & " " & pRow("PERCENT") & "%"
                Next
                ' Splits are applied last, after thresholds or the target count, for these two
                ' methods only.
                ApplySplits(tbHru, dsHru.Tables("tblSplit"))
            End If

            'write the hrus table, numbered in each subbasin
            DeleteAccessTable("hrus", m_wsnOutGDB)
            ' hrus is dropped and created again, so each run replaces the previous HRU set
            ' completely.
            pSQLcommand = New OleDbCommand("CREATE TABLE hrus (OID COUNTER, SUBBASIN Long, HRU Long, LANDUSE Text(4), SOIL Text(60), SLP Text(30), SLOPE Double, AREA Double, ARSUB Double, HRU_FR Double, UNIQUECOMB Text(100), HRU_ID Long, HRU_GIS Text(9));", cnSwatInput)
            pSQLcommand.ExecuteNonQuery()
            ' Sorting by subbasin keeps each subbasin's rows together, so the counter below
            ' numbers them 1, 2, 3 within it in land use, soil and slope order.
            tbHru.DefaultView.Sort = "SUBBASIN, LANDUSE, SOIL, SLP"
            tbHru = tbHru.DefaultView.ToTable()
            tbHru.Columns.Add("HRU")
            tbHru.Columns.Add("HRU_GIS")
            For i = 0 To tbHru.Rows.Count - 1
                pRow = tbHru.Rows(i)
                ' The counter restarts when the subbasin changes. Rows from subbasins 1, 1, 2 get
                ' HRU 1, 2 and then 1, with HRU_GIS "000010001", "000010002" and "000020001".
                If CStr(pRow("SUBBASIN")) <> sSub Then lHru = 0
                sSub = CStr(pRow("SUBBASIN"))
                lHru = lHru + 1
                pRow("HRU") = lHru
                pRow("HRU_GIS") = sStringFnameHRUs(sSub, lHru)
                pSQLcommand = New OleDbCommand("INSERT INTO hrus (SUBBASIN, HRU, LANDUSE, SOIL, SLP, SLOPE, AREA, ARSUB, HRU_FR, UNIQUECOMB, HRU_ID, HRU_GIS) Values(?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?);", cnSwatInput)
                pSQLcommand.Parameters.AddWithValue("@SUBBASIN", pRow("SUBBASIN"))
                pSQLcommand.Parameters.AddWithValue("@HRU", lHru)
                pSQLcommand.Parameters.AddWithValue("@LANDUSE", pRow("LANDUSE"))
                pSQLcommand.Parameters.AddWithValue("@SOIL", pRow("SOIL"))
                pSQLcommand.Parameters.AddWithValue("@SLP", pRow("SLP"))
                pSQLcommand.Parameters.AddWithValue("@SLOPE", pRow("SLOPE"))
                pSQLcommand.Parameters.AddWithValue("@AREA", pRow("AREA"))
                pSQLcommand.Parameters.AddWithValue("@ARSUB", dicSub(sSub))
                ' HRU_FR is the HRU's share of its subbasin; an AREA of 25 in a subbasin of 200
                ' gives 0.125. It relies on every SUBBASIN value having an entry in dicSub.
                pSQLcommand.Parameters.AddWithValue("@HRU_FR", pRow("AREA") / dicSub(sSub))
                pSQLcommand.Parameters.AddWithValue("@UNIQUECOMB", pRow("LANDUSE") & "_" & pRow("SOIL") & "_" & pRow("SLP"))
                ' HRU_ID counts across the whole watershed in sorted order, unlike HRU, which
                ' restarts in each subbasin.
                pSQLcommand.Parameters.AddWithValue("@HRU_ID", i + 1)
                pSQLcommand.Parameters.AddWithValue("@HRU_GIS", pRow("HRU_GIS"))
                pSQLcommand.ExecuteNonQuery()
            Next i

            If chkWriteReport.Checked Then
                ' The report is written under the project's Watershed\text folder, using the same
                ' sorted table and the definition text.
                WriteHruReport(m_wsnProject & "\Watershed\text\HRULandUseSoilsReport.txt", tbHru, dicSub, sDefinition)
            End If

            'the reservoirs, point sources and inlets of MonitoringPoint: res, pp, ppi and their files
            SWAT_InputFileGen.mWriteInputFiles.init(m_pApp)
            ' Sets up the res, pp and ppi tables and their files once mWriteInputFiles has the
            ' application.
            SetupResData()
            setPPdata()
            setPPdata("ppi")

            'MasterProgress: the number of HRUs (a field older projects lack) and the step done
            adpHru.SelectCommand = New OleDbCommand("SELECT * FROM MasterProgress;", cnSwatInput)
            ' MasterProgress is read only to check for the NumHRUs column, which older projects
            ' lack and which is added here before the update.
            adpHru.Fill(dsHru, "tblProgress")
            If Not dsHru.Tables("tblProgress").Columns.Contains("NumHRUs") Then
                pSQLcommand = New OleDbCommand("ALTER TABLE MasterProgress ADD COLUMN NumHRUs long;", cnSwatInput)
                pSQLcommand.ExecuteNonQuery()
            End If
            ' Updates every row of MasterProgress with the HRU count and sets DoneSoilLand to 1.
            pSQLcommand = New OleDbCommand("UPDATE MasterProgress SET NumHRUs = ?, DoneSoilLand = 1;", cnSwatInput)
            pSQLcommand.Parameters.AddWithValue("@NumHRUs", tbHru.Rows.Count)
            pSQLcommand.ExecuteNonQuery()
            Me.Cursor = Cursors.Default

            MsgBox("HRU definition completed: " & tbHru.Rows.Count & " HRUs in " & dicSub.Count & " subbasins.", MsgBoxStyle.Information, "ArcSWAT")
            ' Closing the form runs frmHRUs_Closing, which drops SplitHrus_edit and closes the
            ' connection.
            Me.Close()
        Catch ex As Exception
            ' Any failure resets the cursor and shows the message, and the form stays open.
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub


End Class
