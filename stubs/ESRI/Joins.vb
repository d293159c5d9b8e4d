' Stand-in for ArcObjects (ESRI.ArcGIS.Geodatabase memory relationship classes and
' ESRI.ArcGIS.Carto display joins): a join of a table to a layer's table is kept as settings on
' the layer; its display table is the layer's own table.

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

    Public Interface ITableHistogram
        Property Table() As ITable
        Property Field() As String
    End Interface

End Namespace
