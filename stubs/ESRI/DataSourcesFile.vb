' Stand-in for ArcObjects (ESRI.ArcGIS.DataSourcesFile): the workspace factories of file data. A
' shapefile workspace is a folder of shapefiles and dBASE tables (ShapefileWorkspace.vb). ArcInfo
' coverage workspaces are not kept: the factory finds none.

Imports System.IO
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.DataSourcesFile

    ''' <summary>Coverages are not kept by this stand-in: no folder is an ArcInfo workspace.</summary>
    Public Class ArcInfoWorkspaceFactory
        Implements IWorkspaceFactory

        ''' <summary>A workspace's connection properties from its path (DATABASE).</summary>
        Public Function ReadConnectionPropertiesFromFile(ByVal fileName As String) As IPropertySet Implements IWorkspaceFactory.ReadConnectionPropertiesFromFile
            ' fileName is only copied into DATABASE and never opened; ArcObjects reads the
            ' properties stored inside a connection file.
            Dim pPropertySet As IPropertySet = New PropertySet
            pPropertySet.SetProperty("DATABASE", fileName)
            Return pPropertySet
        End Function

        Public Function IsWorkspace(ByVal fileName As String) As Boolean Implements IWorkspaceFactory.IsWorkspace
            Return False
        End Function
        Public Function Open(ByVal connectionProperties As Object, ByVal hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.Open
            Throw New NotSupportedException("ArcInfo coverages are not kept by this stand-in.")
        End Function
        Public Function OpenFromFile(ByVal fileName As String, ByVal hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            Throw New NotSupportedException("ArcInfo coverages are not kept by this stand-in.")
        End Function
        Public Function Create(ByVal parentDirectory As String, ByVal name As String, ByVal connectionProperties As Object, ByVal hWnd As Integer) As IWorkspaceName Implements IWorkspaceFactory.Create
            Throw New NotSupportedException("ArcInfo coverages are not kept by this stand-in.")
        End Function
    End Class

    Public Class ArcInfoWorkspaceFactoryClass
        Inherits ArcInfoWorkspaceFactory
    End Class

    <System.Runtime.InteropServices.ProgId("esriDataSourcesFile.ShapefileWorkspaceFactory")>
    Public Class ShapefileWorkspaceFactory
        Implements IWorkspaceFactory

        ''' <summary>Any existing folder is a shapefile workspace.</summary>
        ''' <summary>A workspace's connection properties from its path (DATABASE).</summary>
        Public Function ReadConnectionPropertiesFromFile(ByVal fileName As String) As IPropertySet Implements IWorkspaceFactory.ReadConnectionPropertiesFromFile
            Dim pPropertySet As IPropertySet = New PropertySet
            pPropertySet.SetProperty("DATABASE", fileName)
            Return pPropertySet
        End Function

        Public Function IsWorkspace(ByVal fileName As String) As Boolean Implements IWorkspaceFactory.IsWorkspace
            Return Directory.Exists(DataSourcesGDB.AccessWorkspace.LocalPath(fileName))
        End Function

        Public Function Open(ByVal connectionProperties As Object, ByVal hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.Open
            Return OpenFromFile(CStr(CType(connectionProperties, IPropertySet).GetProperty("DATABASE")), hWnd)
        End Function

        Public Function OpenFromFile(ByVal fileName As String, ByVal hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            ' A missing folder raises a .NET DirectoryNotFoundException here, whereas ArcObjects
            ' failures arrive as a COMException, so a handler written only for that will not catch
            ' this.
            If Not IsWorkspace(fileName) Then Throw New DirectoryNotFoundException("Not a shapefile workspace: " & fileName)
            Return New ShapefileWorkspace(fileName)
        End Function

        ''' <summary>Creates the folder parentDirectory\name.</summary>
        Public Function Create(ByVal parentDirectory As String, ByVal name As String, ByVal connectionProperties As Object, ByVal hWnd As Integer) As IWorkspaceName Implements IWorkspaceFactory.Create
            Dim pName As New WorkspaceName
            pName.PathName = parentDirectory.TrimEnd("\"c, "/"c) & "\" & name
            pName.WorkspaceFactoryProgID = "esriDataSourcesFile.ShapefileWorkspaceFactory"
            Directory.CreateDirectory(DataSourcesGDB.AccessWorkspace.LocalPath(pName.PathName))
            Return pName
        End Function
    End Class

    Public Class ShapefileWorkspaceFactoryClass
        Inherits ShapefileWorkspaceFactory
    End Class

End Namespace
