' About dialog whose buttons and label each open a fixed web address with Process.Start, which
' hands it to the shell's default handler. init stores the host IApplication reference in a field
' for the form.
Imports System.Windows.Forms
Imports System.Diagnostics
Imports ESRI.ArcGIS.Framework

Namespace SWAT_PM
Public Class frmAbout

    Private m_pApp As IApplication

    ''' <summary>
    ''' Call this before the form needs the host application; m_pApp stays Nothing until then.
    ''' </summary>
    Public Sub init(ByRef pApp As IApplication)
        m_pApp = pApp
    End Sub

    Private Sub btnSSLWeb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSSLWeb.Click
        Dim SSLLaunch As String
        SSLLaunch = "http://lab.northwind.example/"

        ' Process.Start throws if the shell cannot open the address, and nothing here catches it.
        System.Diagnostics.Process.Start(SSLLaunch)
    End Sub
    Private Sub btnSEIWeb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSEIWeb.Click
        Dim SAILaunch As String
        SAILaunch = "http://www.fabrikam.example"

        System.Diagnostics.Process.Start(SAILaunch)
    End Sub
    Private Sub lblArcSWAT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblArcSWAT.Click
        Dim ArcSWATLaunch As String
        ArcSWATLaunch = "http://www.tailspin.example/swat/arcswat.html"

        System.Diagnostics.Process.Start(ArcSWATLaunch)
    End Sub
End Class
End Namespace
