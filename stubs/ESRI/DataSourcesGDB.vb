' Stand-in for ArcObjects (ESRI.ArcGIS.DataSourcesGDB): the scratch workspace factory (a new
' personal geodatabase in the temporary folder) and the factories of databases this stand-in does
' not keep (file geodatabases refuse to open; SDE is never reached).

Imports System.IO
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.DataSourcesGDB

    ''' <summary>Each call makes a new personal geodatabase in the temporary folder.</summary>
    Public Class ScratchWorkspaceFactory
        Implements IScratchWorkspaceFactory

        Public Function CreateNewScratchWorkspace() As IWorkspace Implements IScratchWorkspaceFactory.CreateNewScratchWorkspace
            Dim pFactory As New AccessWorkspaceFactory
            Dim pName As IWorkspaceName = pFactory.Create(Path.GetTempPath(), "scratch" & Guid.NewGuid().ToString("N").Substring(0, 8), Nothing, 0)
            Return pFactory.OpenFromFile(pName.PathName, 0)
        End Function
    End Class

    Public Class ScratchWorkspaceFactoryClass
        Inherits ScratchWorkspaceFactory
    End Class

    Public Class SdeWorkspaceFactory
    End Class

    ''' <summary>File geodatabases are not kept by this stand-in: opening one fails.</summary>
    Public Class FileGDBWorkspaceFactory
        Implements IWorkspaceFactory

        ''' <summary>A workspace's connection properties from its path (DATABASE).</summary>
        Public Function ReadConnectionPropertiesFromFile(ByVal fileName As String) As ESRI.ArcGIS.esriSystem.IPropertySet Implements IWorkspaceFactory.ReadConnectionPropertiesFromFile
            Dim pPropertySet As ESRI.ArcGIS.esriSystem.IPropertySet = New ESRI.ArcGIS.esriSystem.PropertySet
            pPropertySet.SetProperty("DATABASE", fileName)
            Return pPropertySet
        End Function

        Public Function IsWorkspace(ByVal fileName As String) As Boolean Implements IWorkspaceFactory.IsWorkspace
            Return False
        End Function
        Public Function Open(ByVal connectionProperties As Object, ByVal hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.Open
            Throw New NotSupportedException("File geodatabases are not kept by this stand-in.")
        End Function
        Public Function OpenFromFile(ByVal fileName As String, ByVal hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            Throw New NotSupportedException("File geodatabases are not kept by this stand-in.")
        End Function
        Public Function Create(ByVal parentDirectory As String, ByVal name As String, ByVal connectionProperties As Object, ByVal hWnd As Integer) As IWorkspaceName Implements IWorkspaceFactory.Create
            Throw New NotSupportedException("File geodatabases are not kept by this stand-in.")
        End Function
    End Class

End Namespace
