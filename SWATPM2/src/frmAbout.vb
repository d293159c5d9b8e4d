' An about dialog whose two buttons and one label each open a web address through Process.Start,
' which hands it to the shell's default handler. Init only stores the host application reference
' in m_pApp.
Imports ESRI.ArcGIS.Framework

Public Class frmAbout
    Private m_pApp As IApplication

    Public Sub init(ByRef pApp As IApplication)
        m_pApp = pApp
    End Sub

    Private Sub btnSSLWeb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSSLWeb.Click
        Dim SSLLaunch As String
        SSLLaunch = "http://lab.northwind.example/"

        System.Diagnostics.Process.Start(SSLLaunch)
    End Sub
    Private Sub btnSEIWeb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSEIWeb.Click
        Dim SAILaunch As String
        SAILaunch = "http://www.fabrikam.example"

        System.Diagnostics.Process.Start(SAILaunch)
    End Sub
    ''' <summary>
    ''' The label acts as a link, opening the address it displays.
    ''' </summary>
    Private Sub lblArcSWAT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblArcSWAT.Click
        ' The label's displayed text is the launch target, so editing that text changes where the
        ' click goes; it must stay an address or path the shell can open.
        System.Diagnostics.Process.Start(lblArcSWAT.Text)
    End Sub

End Class
