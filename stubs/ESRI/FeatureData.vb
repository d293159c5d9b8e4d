' Stand-in for ArcObjects (ESRI.ArcGIS.Geodatabase): table helpers the parts use on tables and
' feature classes: attribute indexes (kept as settings only), unique values of a field
' (DataStatistics) and sorted rows (TableSort), computed from the rows of any table.

Imports System.Linq
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Geodatabase

    ''' <summary>An attribute index definition; AddIndex records nothing, so it only holds its settings.</summary>
    Public Class Index
        Implements IIndex, IIndexEdit
        Public Property Fields() As IFields Implements IIndexEdit.Fields
        Public Property Name() As String Implements IIndexEdit.Name
    End Class

    ''' <summary>A cursor over rows already read (any table's rows).</summary>
    Friend Class RowListCursor
        Implements ICursor, IFeatureCursor
        Private ReadOnly m_Fields As IFields
        Private ReadOnly m_Rows As List(Of IRow)
        Private m_Pos As Integer

        Friend Sub New(ByVal fields As IFields, ByVal rows As List(Of IRow))
            m_Fields = fields
            m_Rows = rows
        End Sub

        Public ReadOnly Property Fields() As IFields Implements ICursor.Fields, IFeatureCursor.Fields
            Get
                Return m_Fields
            End Get
        End Property
        Public Function FindField(ByVal name As String) As Integer Implements ICursor.FindField, IFeatureCursor.FindField
            Return m_Fields.FindField(name)
        End Function
        Public Function NextRow() As IRow Implements ICursor.NextRow
            If m_Pos >= m_Rows.Count Then Return Nothing
            m_Pos += 1
            Return m_Rows(m_Pos - 1)
        End Function
        Public Function NextFeature() As IFeature Implements IFeatureCursor.NextFeature
            Return CType(NextRow(), IFeature)
        End Function
        Public Sub UpdateRow(ByVal row As IRow) Implements ICursor.UpdateRow
            row.Store()
        End Sub
        Public Sub UpdateFeature(ByVal feature As IFeature) Implements IFeatureCursor.UpdateFeature
            feature.Store()
        End Sub
        Public Sub DeleteRow() Implements ICursor.DeleteRow, IFeatureCursor.DeleteFeature
            m_Rows(m_Pos - 1).Delete()
        End Sub
        Public Sub InsertRow(ByVal buffer As IRow) Implements ICursor.InsertRow
            Throw New NotSupportedException("Rows are not inserted through a sorted cursor.")
        End Sub
        Public Function InsertFeature(ByVal buffer As IFeatureBuffer) As Object Implements IFeatureCursor.InsertFeature
            Throw New NotSupportedException("Features are not inserted through a sorted cursor.")
        End Function
        Public Sub Flush() Implements ICursor.Flush, IFeatureCursor.Flush
        End Sub
    End Class

    ''' <summary>The distinct values of a field over the rows of a cursor, in ascending order.</summary>
    Public Class DataStatistics
        Implements IDataStatistics
        Public Property Cursor() As ICursor Implements IDataStatistics.Cursor
        Public Property Field() As String Implements IDataStatistics.Field

        ''' <summary>Reads the rest of the cursor; Current is Nothing once the values are used up.</summary>
        Public Function UniqueValues() As System.Collections.IEnumerator Implements IDataStatistics.UniqueValues
            Dim values As New List(Of Object)
            Dim pRow As IRow = Cursor.NextRow()
            While pRow IsNot Nothing
                Dim v As Object = pRow.Value(pRow.Fields.FindField(Field))
                If Not TypeOf v Is DBNull AndAlso Not values.Contains(v) Then values.Add(v)
                pRow = Cursor.NextRow()
            End While
            values.Sort(AddressOf TableSort.CompareValues)
            Return New ValueEnumerator(values)
        End Function

        Private Class ValueEnumerator
            Implements System.Collections.IEnumerator
            Private ReadOnly m_Values As List(Of Object)
            Private m_Pos As Integer = -1
            Friend Sub New(ByVal values As List(Of Object))
                m_Values = values
            End Sub
            Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
                Get
                    If m_Pos < 0 OrElse m_Pos >= m_Values.Count Then Return Nothing
                    Return m_Values(m_Pos)
                End Get
            End Property
            Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
                If m_Pos < m_Values.Count Then m_Pos += 1
                Return m_Pos < m_Values.Count
            End Function
            Public Sub Reset() Implements System.Collections.IEnumerator.Reset
                m_Pos = -1
            End Sub
        End Class
    End Class

    Public Class DataStatisticsClass
        Inherits DataStatistics
    End Class

    ''' <summary>The rows of a table (those its query filter takes) in the order of one or more fields.</summary>
    Public Class TableSort
        Implements ITableSort
        Private ReadOnly m_Ascending As New Dictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly m_CaseSensitive As New Dictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
        Private m_Rows As List(Of IRow)

        Public Property Fields() As String = "" Implements ITableSort.Fields
        Public Property QueryFilter() As IQueryFilter Implements ITableSort.QueryFilter
        Public Property Table() As ITable Implements ITableSort.Table

        Private Property SortAscending(ByVal field As String) As Boolean Implements ITableSort.Ascending
            Get
                Return Not m_Ascending.ContainsKey(field) OrElse m_Ascending(field)
            End Get
            Set(ByVal value As Boolean)
                m_Ascending(field) = value
            End Set
        End Property

        Private Property SortCaseSensitive(ByVal field As String) As Boolean Implements ITableSort.CaseSensitive
            Get
                Return m_CaseSensitive.ContainsKey(field) AndAlso m_CaseSensitive(field)
            End Get
            Set(ByVal value As Boolean)
                m_CaseSensitive(field) = value
            End Set
        End Property

        Public Sub set_Ascending(ByVal field As String, ByVal value As Boolean) Implements ITableSortSetters.set_Ascending
            m_Ascending(field) = value
        End Sub

        Public Sub set_CaseSensitive(ByVal field As String, ByVal value As Boolean) Implements ITableSortSetters.set_CaseSensitive
            m_CaseSensitive(field) = value
        End Sub

        ''' <summary>Reads and orders the rows (the cancel tracker is not used).</summary>
        Public Sub Sort(ByVal trackCancel As Object) Implements ITableSort.Sort
            m_Rows = New List(Of IRow)
            Dim pCursor As ICursor = Table.Search(QueryFilter, False)
            Dim pRow As IRow = pCursor.NextRow()
            While pRow IsNot Nothing
                m_Rows.Add(pRow)
                pRow = pCursor.NextRow()
            End While
            Dim names As New List(Of String)
            For Each s As String In Fields.Split(","c)
                If s.Trim() <> "" Then names.Add(s.Trim())
            Next
            Dim cmp As Comparison(Of IRow) = Function(a, b)
                            For Each sName As String In names
                                Dim i As Integer = a.Fields.FindField(sName)
                                Dim va As Object = a.Value(i), vb As Object = b.Value(i)
                                If Not SortCaseSensitive(sName) AndAlso TypeOf va Is String AndAlso TypeOf vb Is String Then
                                    va = CStr(va).ToUpperInvariant()
                                    vb = CStr(vb).ToUpperInvariant()
                                End If
                                Dim c As Integer = CompareValues(va, vb)
                                If c <> 0 Then Return If(SortAscending(sName), c, -c)
                            Next
                            Return 0
                        End Function
            m_Rows = m_Rows.OrderBy(Function(r) r, Comparer(Of IRow).Create(cmp)).ToList()
        End Sub

        Public ReadOnly Property Rows() As ICursor Implements ITableSort.Rows
            Get
                Return New RowListCursor(Table.Fields, m_Rows)
            End Get
        End Property

        ''' <summary>Orders two field values: nulls first, numbers by value, anything else as text.</summary>
        Friend Shared Function CompareValues(ByVal a As Object, ByVal b As Object) As Integer
            Dim bNullA As Boolean = a Is Nothing OrElse TypeOf a Is DBNull
            Dim bNullB As Boolean = b Is Nothing OrElse TypeOf b Is DBNull
            If bNullA OrElse bNullB Then Return If(bNullA, 0, 1) - If(bNullB, 0, 1)
            If IsNumeric(a) AndAlso IsNumeric(b) AndAlso Not TypeOf a Is String AndAlso Not TypeOf b Is String Then Return CDbl(a).CompareTo(CDbl(b))
            Return String.CompareOrdinal(CStr(a), CStr(b))
        End Function
    End Class

    Public Class TableSortClass
        Inherits TableSort
    End Class

End Namespace
