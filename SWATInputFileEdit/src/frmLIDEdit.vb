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
        End If
    End Sub
End Class
End Namespace
