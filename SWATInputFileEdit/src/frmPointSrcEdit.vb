Namespace SWAT_InputFileEdit
''' <summary>
''' Edits the point source (pp) or inlet (ppi) of the subbasin chosen in frmSelPtSrc
''' (valCurrPtSrc). The data type list sets the record's TYPE as WritePP reads it: 11 constant,
''' 8 annual, 7 monthly, 10 daily records (the table named in Annualrec/Monthlyrec/Dailyrec).
''' </summary>
Public Class frmPointSrcEdit
    Inherits frmRecordEdit
    Public mLabelText As String
    ' The table edited: "pp" point sources, "ppi" inlets.
    Public Property mType() As String
        Get
            Return m_strTable
        End Get
        Set(ByVal value As String)
            m_strTable = value
        End Set
    End Property
    Private ReadOnly iTypes() As Integer = {11, 8, 7, 10}
    Public WithEvents cboType As New ComboBox With {.Name = "cboType", .DropDownStyle = ComboBoxStyle.DropDownList, .Width = 200}

    Public Sub New()
        MyBase.New("pp", "pprng", "SUBBASIN", False)
        m_Filter("SUBBASIN") = valCurrPtSrc
        cboType.Items.AddRange(New Object() {"Constant", "Annual Records", "Monthly Records", "Daily Records"})
    End Sub

    Private Sub frmPointSrcEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblRecord.Text = mLabelText
        cboRecord.Visible = False
        cboType.Location = cboRecord.Location
        Me.Controls.Add(cboType)
        If dictFields.ContainsKey("TYPE") AndAlso IsNumeric(dictFields("TYPE").Text) Then cboType.SelectedIndex = Array.IndexOf(iTypes, CInt(dictFields("TYPE").Text))
    End Sub

    Private Sub cboType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboType.SelectedIndexChanged
        If dictFields.ContainsKey("TYPE") AndAlso Not dictFields("TYPE").ReadOnly Then dictFields("TYPE").Text = iTypes(cboType.SelectedIndex)
    End Sub
End Class
End Namespace
