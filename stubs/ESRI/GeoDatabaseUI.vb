' Stand-in for ArcObjects (ESRI.ArcGIS.GeoDatabaseUI): the export operation the parts use.

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.GeoDatabaseUI

    Public Interface IExportOperation
        Sub ExportFeatureClass(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing, Optional ByVal p3 As Object = Nothing, Optional ByVal p4 As Object = Nothing, Optional ByVal p5 As Object = Nothing, Optional ByVal p6 As Object = Nothing)
        Sub ExportTable(ByVal inTableName As IDatasetName, ByVal queryFilter As IQueryFilter, ByVal selectionSet As ISelectionSet, ByVal outTableName As IDatasetName, ByVal hWnd As Integer)
    End Interface

    ''' <summary>Copies a table (the rows of the selection set, if one is given) into a new table.</summary>
    Public Class ExportOperation
        Implements IExportOperation

        Public Sub ExportTable(ByVal inTableName As IDatasetName, ByVal queryFilter As IQueryFilter, ByVal selectionSet As ISelectionSet, ByVal outTableName As IDatasetName, ByVal hWnd As Integer) Implements IExportOperation.ExportTable
            Dim pInTable As ITable = CType(inTableName, IName).Open()
            Dim pOutWS As IFeatureWorkspace = CType(outTableName.WorkspaceName, IName).Open()
            Dim pOutTable As ITable = pOutWS.CreateTable(outTableName.Name, pInTable.Fields, Nothing, Nothing, "")
            Dim pCursor As ICursor
            If selectionSet Is Nothing Then
                pCursor = pInTable.Search(queryFilter, False)
            Else
                selectionSet.Search(queryFilter, False, pCursor)
            End If
            Dim pInsert As ICursor = pOutTable.Insert(True)
            Dim pRow As IRow = pCursor.NextRow
            While pRow IsNot Nothing
                pInsert.InsertRow(pRow)
                pRow = pCursor.NextRow
            End While
        End Sub

        Public Sub ExportFeatureClass(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing, Optional ByVal p3 As Object = Nothing, Optional ByVal p4 As Object = Nothing, Optional ByVal p5 As Object = Nothing, Optional ByVal p6 As Object = Nothing) Implements IExportOperation.ExportFeatureClass
            Throw New NotSupportedException("Feature classes are not kept by this stand-in yet.")
        End Sub
    End Class

End Namespace
