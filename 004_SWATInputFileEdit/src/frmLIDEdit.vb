Namespace SWAT_InputFileEdit
''' <summary>
''' Edits low impact development records: from Databases the lid table of the parameter database,
''' from Subbasins Data the lid records of the chosen subbasin in the project database.
''' </summary>
Public Class frmLIDEdit
    Inherits frmRecordEdit

    Public Sub New()
        Me.New(frmEditSubInputForm Is Nothing OrElse Not frmEditSubInputForm.Visible)
    End Sub

    ' The parameter database's records are named by LID_NAME (Add New names its copy there).
    Private Sub New(ByVal bParamDB As Boolean)
        MyBase.New("lid", "lidrng", If(bParamDB, "LID_NAME", ""), bParamDB)
        Me.Text = "Edit Low Impact Development (LID)"
        If Not m_bParamDB Then
            FilterSubInput(False)
            AddHelper("Detention Pond", Function()
                                     frmDPDForm = New frmDPDEdit
                                     Return frmDPDForm
                                 End Function)
            AddHelper("Wet Pond", Function()
                                     frmWPDForm = New frmWPDEdit
                                     Return frmWPDForm
                                 End Function)
            AddHelper("Retention Irrigation Basin", Function()
                                     frmRIBForm = New frmRIBEdit
                                     Return frmRIBForm
                                 End Function)
            AddHelper("Sand Filter Bed", Function()
                                     frmSFBForm = New frmSFBEdit
                                     Return frmSFBForm
                                 End Function)
        End If
    End Sub
End Class
End Namespace
