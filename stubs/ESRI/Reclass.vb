' Stand-in for ArcObjects (ESRI.ArcGIS.GeoAnalyst remaps and reclass):
' reclassifying the cells of a raster by a number remap or by a table of ranges.

Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.GeoAnalyst

    Public Interface INumberRemap
        Sub MapValue(ByVal inValue As Double, ByVal outValue As Integer)
        Sub MapRange(ByVal fromValue As Double, ByVal toValue As Double, ByVal outValue As Integer)
        Sub MapValueToNoData(ByVal inValue As Double)
    End Interface

    Public Interface IReclassOp
        Function ReclassByRemap(ByVal geoDataset As Object, ByVal remap As Object, ByVal noDataToMissing As Boolean) As IGeoDataset
        Function Reclass(ByVal geoDataset As Object, ByVal table As ITable, ByVal fromField As String, ByVal toField As String, ByVal outField As String, ByVal noDataToMissing As Boolean) As IGeoDataset
    End Interface

    ''' <summary>Values and ranges mapped to new whole numbers (NaN for NoData).</summary>
    Public Class NumberRemap
        Implements INumberRemap
        Friend ReadOnly Ranges As New List(Of Double())
        Public Sub MapValue(ByVal inValue As Double, ByVal outValue As Integer) Implements INumberRemap.MapValue
            Ranges.Add(New Double() {inValue, inValue, outValue})
        End Sub
        Public Sub MapRange(ByVal fromValue As Double, ByVal toValue As Double, ByVal outValue As Integer) Implements INumberRemap.MapRange
            Ranges.Add(New Double() {fromValue, toValue, outValue})
        End Sub
        Public Sub MapValueToNoData(ByVal inValue As Double) Implements INumberRemap.MapValueToNoData
            Ranges.Add(New Double() {inValue, inValue, Double.NaN})
        End Sub
        ''' <summary>The new value of v; found is False when no value or range holds it.</summary>
        Friend Function Lookup(ByVal v As Double, ByRef found As Boolean) As Double
            For Each r As Double() In Ranges
                If v >= r(0) AndAlso v <= r(1) Then
                    found = True
                    Return r(2)
                End If
            Next
            found = False
            Return Double.NaN
        End Function
    End Class

    Public Class NumberRemapClass
        Inherits NumberRemap
    End Class

    ''' <summary>Reclassify: the cells a remap holds get their new value; the others keep theirs, or
    ''' become NoData when noDataToMissing is True.</summary>
    Public Class RasterReclassOp
        Inherits RasterAnalysis
        Implements IReclassOp

        Public Function ReclassByRemap(ByVal geoDataset As Object, ByVal remap As Object, ByVal noDataToMissing As Boolean) As IGeoDataset Implements IReclassOp.ReclassByRemap
            Dim pRemap As NumberRemap = CType(remap, NumberRemap)
            Return CellWise(New Object() {geoDataset}, True, Function(v) Remapped(pRemap, v(0), noDataToMissing))
        End Function

        ''' <summary>The table's rows give the ranges: fromField to toField becomes outField.</summary>
        Public Function Reclass(ByVal geoDataset As Object, ByVal table As ITable, ByVal fromField As String, ByVal toField As String, ByVal outField As String, ByVal noDataToMissing As Boolean) As IGeoDataset Implements IReclassOp.Reclass
            Dim pRemap As New NumberRemap
            Dim pCursor As ICursor = table.Search(Nothing, False)
            Dim pRow As IRow = pCursor.NextRow
            Do While pRow IsNot Nothing
                pRemap.MapRange(CDbl(pRow.Value(table.FindField(fromField))), CDbl(pRow.Value(table.FindField(toField))), CInt(pRow.Value(table.FindField(outField))))
                pRow = pCursor.NextRow
            Loop
            Return ReclassByRemap(geoDataset, pRemap, noDataToMissing)
        End Function

        Private Shared Function Remapped(ByVal pRemap As NumberRemap, ByVal v As Double, ByVal noDataToMissing As Boolean) As Double
            If Double.IsNaN(v) Then Return Double.NaN
            Dim bFound As Boolean
            Dim d As Double = pRemap.Lookup(v, bFound)
            If bFound Then Return d
            Return If(noDataToMissing, Double.NaN, v)
        End Function
    End Class

    Public Class RasterReclassOpClass
        Inherits RasterReclassOp
    End Class

End Namespace
