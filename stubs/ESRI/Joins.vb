' Stand-in for ArcObjects (ESRI.ArcGIS.Geodatabase memory relationship classes and
' ESRI.ArcGIS.Carto display joins): a join of a table to a layer's table is kept as settings on
' the layer; its display table is the joined table, made in the scratch geodatabase when asked for.

Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Geodatabase

    Public Enum esriRelCardinality
        esriRelCardinalityOneToOne = 1
        esriRelCardinalityOneToMany = 2
        esriRelCardinalityManyToMany = 3
    End Enum

    Public Interface IRelationshipClass
        ReadOnly Property OriginClass() As Object
        ReadOnly Property DestinationClass() As Object
        ReadOnly Property OriginPrimaryKey() As String
        ReadOnly Property OriginForeignKey() As String
    End Interface

    Public Interface IMemoryRelationshipClassFactory
        Function Open(ByVal name As String, ByVal originForeignClass As Object, ByVal originForeignKey As String, ByVal destinationClass As Object, ByVal destinationForeignKey As String, ByVal forwardLabel As String, ByVal backwardLabel As String, ByVal cardinality As esriRelCardinality) As IRelationshipClass
    End Interface

    ''' <summary>A relationship between two tables by key fields, held in memory.</summary>
    Public Class MemoryRelationshipClass
        Implements IRelationshipClass
        Friend Sub New(ByVal origin As Object, ByVal originKey As String, ByVal destination As Object, ByVal destinationKey As String)
            OriginClass = origin
            OriginPrimaryKey = originKey
            DestinationClass = destination
            OriginForeignKey = destinationKey
        End Sub
        Public ReadOnly Property OriginClass() As Object Implements IRelationshipClass.OriginClass
        Public ReadOnly Property DestinationClass() As Object Implements IRelationshipClass.DestinationClass
        Public ReadOnly Property OriginPrimaryKey() As String Implements IRelationshipClass.OriginPrimaryKey
        Public ReadOnly Property OriginForeignKey() As String Implements IRelationshipClass.OriginForeignKey
    End Class

    Public Class MemoryRelationshipClassFactory
        Implements IMemoryRelationshipClassFactory
        Public Function Open(ByVal name As String, ByVal originForeignClass As Object, ByVal originForeignKey As String, ByVal destinationClass As Object, ByVal destinationForeignKey As String, ByVal forwardLabel As String, ByVal backwardLabel As String, ByVal cardinality As esriRelCardinality) As IRelationshipClass Implements IMemoryRelationshipClassFactory.Open
            Return New MemoryRelationshipClass(originForeignClass, originForeignKey, destinationClass, destinationForeignKey)
        End Function
    End Class

    Public Class MemoryRelationshipClassFactoryClass
        Inherits MemoryRelationshipClassFactory
    End Class

End Namespace

Namespace ESRI.ArcGIS.Carto

    Public Enum esriJoinType
        esriLeftOuterJoin = 0
        esriLeftInnerJoin = 1
    End Enum

    Public Interface IDisplayTable
        ReadOnly Property DisplayTable() As ITable
    End Interface

    Public Interface IDisplayRelationshipClass
        Sub DisplayRelationshipClass(ByVal relClass As IRelationshipClass, ByVal joinType As esriJoinType)
        ReadOnly Property RelationshipClass() As IRelationshipClass
        ReadOnly Property JoinType() As esriJoinType
    End Interface

    ''' <summary>
    ''' The table a join shows: each row of the destination table (the layer's) with the values of
    ''' the first origin row whose key matches (an inner join leaves out the rows with none). The
    ''' rows keep the destination's object IDs and are read anew from the joined tables each time the
    ''' table is read; the fields are named by their table, "landuse.vat:Value" for a grid's value
    ''' table and "LUArea.Areaper" for another table. Shapes are left out.
    ''' </summary>
    Friend Module JoinedTable

        Public Function [Of](ByVal pRelClass As IRelationshipClass, ByVal eJoinType As esriJoinType) As ITable
            Dim cols As New List(Of String)
            Dim rows As List(Of Object()) = JoinRows(pRelClass, eJoinType, cols)
            Dim pTable As Table = CType(DataSourcesRaster.RasterStore.ScratchTable("Join", String.Join(", ", cols), rows, -1), Table)
            pTable.Refresh = Sub()
                                 Dim sParams As New List(Of String)
                                 pTable.m_Store.Execute(pTable.m_Name, "DELETE FROM [" & pTable.m_Name & "]")
                                 For Each r As Object() In JoinRows(pRelClass, eJoinType, New List(Of String))
                                     If sParams.Count = 0 Then sParams.AddRange(Enumerable.Range(0, r.Length).Select(Function(k) "@p" & k))
                                     pTable.m_Store.Execute(pTable.m_Name, "INSERT INTO [" & pTable.m_Name & "] VALUES (" & String.Join(", ", sParams) & ")", r)
                                 Next
                             End Sub
            Return pTable
        End Function

        ''' <summary>The joined rows; the column definitions are added to cols.</summary>
        Private Function JoinRows(ByVal pRelClass As IRelationshipClass, ByVal eJoinType As esriJoinType, ByVal cols As List(Of String)) As List(Of Object())
            Dim pDest As ITable = CType(pRelClass.DestinationClass, ITable)
            Dim pOrigin As ITable = CType(pRelClass.OriginClass, ITable)
            Dim iDestKey As Integer = KeyField(pDest, pRelClass.OriginForeignKey)
            Dim iOriginKey As Integer = KeyField(pOrigin, pRelClass.OriginPrimaryKey)

            Dim origin As New Dictionary(Of String, Object())
            For Each values As Object() In RowsOf(pOrigin)
                Dim sKey As String = KeyOf(values(iOriginKey))
                If sKey IsNot Nothing AndAlso Not origin.ContainsKey(sKey) Then origin(sKey) = values
            Next

            Dim destCols As List(Of Integer) = Columns(pDest, PrefixOf(pDest), cols, True)
            Dim originCols As List(Of Integer) = Columns(pOrigin, PrefixOf(pOrigin), cols, False)
            Dim iDestOID As Integer = OIDField(pDest)
            Dim rows As New List(Of Object())
            For Each values As Object() In RowsOf(pDest)
                Dim match As Object() = Nothing
                Dim sKey As String = KeyOf(values(iDestKey))
                If sKey IsNot Nothing Then origin.TryGetValue(sKey, match)
                If match Is Nothing AndAlso eJoinType = esriJoinType.esriLeftInnerJoin Then Continue For
                Dim row As New List(Of Object)
                row.Add(values(iDestOID))
                For Each i As Integer In destCols
                    row.Add(values(i))
                Next
                For Each i As Integer In originCols
                    row.Add(If(match Is Nothing, DBNull.Value, match(i)))
                Next
                rows.Add(row.ToArray())
            Next
            Return rows
        End Function

        ''' <summary>The field of a key; a key the table lacks (a grid value table's Rowid) is its object ID.</summary>
        Private Function KeyField(ByVal pTable As ITable, ByVal sKey As String) As Integer
            Dim i As Integer = pTable.FindField(sKey)
            If i < 0 Then i = OIDField(pTable)
            Return i
        End Function

        Private Function OIDField(ByVal pTable As ITable) As Integer
            For i As Integer = 0 To pTable.Fields.FieldCount - 1
                If pTable.Fields.Field(i).Type = esriFieldType.esriFieldTypeOID Then Return i
            Next
            Return 0
        End Function

        ''' <summary>Numbers compare by value, text without case; Nothing for a null.</summary>
        Private Function KeyOf(ByVal v As Object) As String
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return Nothing
            If TypeOf v Is String Then Return CStr(v).Trim().ToUpperInvariant()
            Return Convert.ToDouble(v).ToString("R", Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>"<grid>.vat:" for a raster layer's value table (grid names in lower case), "<name>." for a table.</summary>
        Private Function PrefixOf(ByVal pTable As ITable) As String
            If TypeOf pTable Is RasterLayer Then
                Dim sName As String
                Try
                    sName = CType(pTable, IDataset).Name
                Catch ex As Exception
                    sName = CType(pTable, ILayer).Name
                End Try
                Return sName.ToLowerInvariant() & ".vat:"
            End If
            Return CType(pTable, IDataset).Name & "."
        End Function

        ''' <summary>Adds the column definitions of pTable's fields (but shapes, and the destination's
        ''' object ID, the scratch table's own) to cols; returns the indexes of those fields.</summary>
        Private Function Columns(ByVal pTable As ITable, ByVal sPrefix As String, ByVal cols As List(Of String), ByVal bDestination As Boolean) As List(Of Integer)
            Dim used As New List(Of Integer)
            For i As Integer = 0 To pTable.Fields.FieldCount - 1
                Dim pField As IField = pTable.Fields.Field(i)
                If pField.Type = esriFieldType.esriFieldTypeGeometry Then Continue For
                If bDestination AndAlso i = OIDField(pTable) Then Continue For
                Dim pCopy As New Field
                pCopy.Name = sPrefix & pField.Name
                pCopy.Length = pField.Length
                pCopy.Type = If(pField.Type = esriFieldType.esriFieldTypeOID, esriFieldType.esriFieldTypeInteger, pField.Type)
                cols.Add(SqlStore.ColumnDef(pCopy))
                used.Add(i)
            Next
            Return used
        End Function

        Private Iterator Function RowsOf(ByVal pTable As ITable) As IEnumerable(Of Object())
            Dim pCursor As ICursor = pTable.Search(Nothing, False)
            Dim pRow As IRow = pCursor.NextRow
            While pRow IsNot Nothing
                Dim values(pTable.Fields.FieldCount - 1) As Object
                For i As Integer = 0 To values.Length - 1
                    If pTable.Fields.Field(i).Type <> esriFieldType.esriFieldTypeGeometry Then values(i) = pRow.Value(i)
                Next
                Yield values
                pRow = pCursor.NextRow
            End While
        End Function

    End Module

    Public Interface ITableHistogram
        Property Table() As ITable
        Property Field() As String
    End Interface

End Namespace
