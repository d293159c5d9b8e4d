' Stand-in for the Common Controls ActiveX progress bar (AxMSComctlLib.AxProgressBar): WinForms'
' ProgressBar with the members the forms' designers set (OcxState, the ISupportInitialize pair).

Namespace AxMSComctlLib

    Public Class AxProgressBar
        Inherits ProgressBar
        Implements System.ComponentModel.ISupportInitialize

        ''' <summary>The control's saved ActiveX state; kept, not read.</summary>
        Public Property OcxState As AxHost.State

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
