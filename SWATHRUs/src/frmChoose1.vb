' Lets the user pick which SWAT lookup table, crop or urban, to take codes from, then passes
' control to frmChoose1_a. Load fills the combo box, and picking a value enables OK. OK opens the
' chosen table from the Access geodatabase at m_wsnSwatGDB into the shared pSWTable. It also sets
' the shared sSortField, lDescrip and lCode, which frmChoose1_a reads when it loads, so they are
' set before its ShowDialog call.
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase

Public Class frmChoose1
    Private Sub cmbLCDBF_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLCDBF.SelectedValueChanged
        On Error GoTo ErrorHandler
        ' OK starts out disabled and becomes usable only once a table name has been picked.
        cmdOK2.Enabled = True

        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub

    Private Sub cmdCancel2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel2.Click
        On Error GoTo ErrorHandler
        cmbLCDBF.Items.Clear()
        Me.Hide()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub

    Private Sub cmdOK2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK2.Click
        On Error GoTo ErrorHandler
        'declare variables

        Dim m_sLuDbfSelected As String
        Dim m_pAccessWS As IFeatureWorkspace
        Dim m_ipWorkspaceFactory As IWorkspaceFactory


        ' Reads the selection through the shared frmChoose1Form instance rather than Me; the combo
        ' text is also used as the name of the table opened below.
        m_sLuDbfSelected = frmChoose1Form.cmbLCDBF.Text

        frmChoose1aForm = New frmChoose1_a
        m_ipWorkspaceFactory = New AccessWorkspaceFactory
        m_pAccessWS = m_ipWorkspaceFactory.OpenFromFile(m_wsnSwatGDB, 0)
        pSWTable = m_pAccessWS.OpenTable(m_sLuDbfSelected)

        'determine which table was selected
        Select Case m_sLuDbfSelected
            Case "crop"
                frmChoose1aForm.Text = "SWAT-Land Cover/Plant"
                frmChoose1aForm.lblCode.Text = "Select land cover/plant code"
                sSortField = "CROPNAME"
                ' lDescrip and lCode are field indexes into rows of pSWTable; frmChoose1_a shows
                ' the field at lDescrip before '-->' and the field at lCode after it.
                lDescrip = 4
                lCode = 2
            Case "urban"
                frmChoose1aForm.Text = "SWAT-Urban"
                frmChoose1aForm.lblCode.Text = "Select Urban Code"
                sSortField = "URBFLNM"
                lDescrip = 3
                lCode = 2
        End Select
        frmChoose1aForm.ShowDialog()
        Me.Hide()
        Me.Close()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub

    Private Sub frmChoose1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrorHandler
        cmbLCDBF.Items.Add("crop")
        cmbLCDBF.Items.Add("urban")
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
End Class
