Imports ESRI.ArcGIS.ArcMapUI

Partial Friend Class frmMain
    ''' <summary>
    ''' Closes the form when another map document is opened: its project is the one of the
    ''' document it was opened on.
    ''' </summary>
    Private Sub SetupEvents()
        dOpenDocE = New IDocumentEvents_OpenDocumentEventHandler(AddressOf Me.Close)
        AddHandler CType(m_pApp.Document, IDocumentEvents_Event).OpenDocument, dOpenDocE
    End Sub
End Class
