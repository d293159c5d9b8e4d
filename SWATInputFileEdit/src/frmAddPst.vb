Namespace SWAT_InputFileEdit
''' <summary>Lists the pesticides of the parameter database (pest); OK puts the shown one (IPNUM) into
''' the first free PESTNUM field of the soil chemical record that opened it.</summary>
Public Class frmAddPst
    Inherits frmRecordEdit

    Public Sub New(ByVal dictChm As Dictionary(Of String, TextBox))
        MyBase.New("pest", "pestrng", "PESTNAME", True)
        Me.Text = "Add Pesticide"
        AsLookup(Sub(dr)
                     Dim txt As TextBox = dictChm.Where(Function(kv) kv.Key.ToUpper.StartsWith("PESTNUM") AndAlso Val(kv.Value.Text) = 0).Select(Function(kv) kv.Value).FirstOrDefault
                     If txt Is Nothing Then MsgBox("The soil chemical record holds no more pesticides.", MsgBoxStyle.Exclamation, "ArcSWAT") Else txt.Text = dr("IPNUM").ToString
                 End Sub)
    End Sub
End Class
End Namespace
