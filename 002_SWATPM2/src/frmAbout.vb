Imports ESRI.ArcGIS.Framework

Public Class frmAbout
    Private m_pApp As IApplication

    ''' <summary>
    ''' Keeps the host application reference the caller passes in for this window.
    ''' </summary>
    Public Sub init(ByRef pApp As IApplication)
        m_pApp = pApp
    End Sub

End Class
