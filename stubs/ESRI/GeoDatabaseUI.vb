' Stand-in for ArcObjects (ESRI.ArcGIS.GeoDatabaseUI): the export operation (tables and feature
' classes copied into a new table or feature class) and the field calculator the parts use.

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.GeoDatabaseUI

    Public Interface IExportOperation
        Sub ExportFeatureClass(ByVal inFeatureClassName As IDatasetName, ByVal queryFilter As IQueryFilter, ByVal selectionSet As ISelectionSet, ByVal outGeometryDef As Object, ByVal outFeatureClassName As Object, ByVal hWnd As Integer)
        Sub ExportTable(ByVal inTableName As IDatasetName, ByVal queryFilter As IQueryFilter, ByVal selectionSet As ISelectionSet, ByVal outTableName As IDatasetName, ByVal hWnd As Integer)
    End Interface

    ''' <summary>Copies a table or feature class (the rows of the selection set, if one is given) into a new one.</summary>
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

        ''' <summary>
        ''' Creates the feature class outFeatureClassName (in the workspace it names) with the fields of
        ''' the input, its shape field defined by outGeometryDef when one is given, and copies the
        ''' features the query filter and selection set take.
        ''' </summary>
        Public Sub ExportFeatureClass(ByVal inFeatureClassName As IDatasetName, ByVal queryFilter As IQueryFilter, ByVal selectionSet As ISelectionSet, ByVal outGeometryDef As Object, ByVal outFeatureClassName As Object, ByVal hWnd As Integer) Implements IExportOperation.ExportFeatureClass
            Dim pInFC As IFeatureClass = CType(inFeatureClassName, IName).Open()
            Dim pOutName As IDatasetName = CType(outFeatureClassName, IDatasetName)
            Dim pOutWS As IFeatureWorkspace = CType(pOutName.WorkspaceName, IName).Open()
            Dim pFields As New Fields
            For i As Integer = 0 To pInFC.Fields.FieldCount - 1
                Dim pField As IField = pInFC.Fields.Field(i)
                If pField.Type = esriFieldType.esriFieldTypeGeometry AndAlso outGeometryDef IsNot Nothing Then
                    Dim pShape As New Field
                    pShape.Name = pField.Name
                    pShape.Type = esriFieldType.esriFieldTypeGeometry
                    pShape.GeometryDef = outGeometryDef
                    pField = pShape
                End If
                pFields.AddField(pField)
            Next
            Dim pOutFC As IFeatureClass = pOutWS.CreateFeatureClass(pOutName.Name, pFields, Nothing, Nothing, esriFeatureType.esriFTSimple, pInFC.ShapeFieldName, "")
            Dim pCursor As IFeatureCursor
            If selectionSet Is Nothing Then
                pCursor = pInFC.Search(queryFilter, False)
            Else
                Dim pRows As ICursor = Nothing
                selectionSet.Search(queryFilter, False, pRows)
                pCursor = CType(pRows, IFeatureCursor)
            End If
            Dim pInsert As IFeatureCursor = pOutFC.Insert(True)
            Dim pFeature As IFeature = pCursor.NextFeature
            While pFeature IsNot Nothing
                pInsert.InsertFeature(CType(pFeature, IFeatureBuffer))
                pFeature = pCursor.NextFeature
            End While
        End Sub
    End Class

    Public Interface ICalculator
        Sub Calculate()
        Property Cursor() As Object
        Property Expression() As Object
        Property Field() As Object
    End Interface

    ''' <summary>
    ''' Sets a field of the rows of a cursor to an expression of the row's fields, e.g. "[GRIDCODE]"
    ''' or "[AREA] / 10000"; the expression is worked out by SQLite for each row.
    ''' </summary>
    Public Class Calculator
        Implements ICalculator
        Public Property Cursor() As Object Implements ICalculator.Cursor
        Public Property Expression() As Object Implements ICalculator.Expression
        Public Property Field() As Object Implements ICalculator.Field

        Public Sub Calculate() Implements ICalculator.Calculate
            Dim pCursor As Geodatabase.Cursor = CType(Cursor, Geodatabase.Cursor)
            Dim pTable As Table = pCursor.m_Table
            Dim iOID As Integer = pTable.FindField(pTable.OIDFieldName)
            For Each r As Object() In pCursor.m_Rows
                pTable.m_Store.Execute(pTable.Name, "UPDATE [" & pTable.Name & "] SET [" & CStr(Field) & "] = (" & CStr(Expression) & ") WHERE [" & pTable.OIDFieldName & "] = @p0", r(iOID))
            Next
        End Sub
    End Class

End Namespace
