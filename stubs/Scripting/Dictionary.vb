' Stand-in for the Scripting runtime's Dictionary (scrrun.dll): keys of any kind, kept in the order added.

Namespace Scripting

    ''' <summary>How string keys compare: BinaryCompare exactly, the others ignoring case.</summary>
    Public Enum CompareMethod
        BinaryCompare = 0
        TextCompare = 1
        DatabaseCompare = 2
    End Enum

    ''' <summary>The interface the code declares its dictionaries as.</summary>
    Public Interface IDictionary
        Default Property Item(ByVal Key As Object) As Object
        ReadOnly Property Count() As Integer
        Property CompareMode() As CompareMethod
        Sub Add(ByVal Key As Object, ByVal Item As Object)
        Function Exists(ByVal Key As Object) As Boolean
        Function Keys() As Object()
        Function Items() As Object()
        Sub Remove(ByVal Key As Object)
        Sub RemoveAll()
    End Interface

    ''' <summary>Key/value pairs. Numeric keys compare by value whatever their type (an enum
    ''' value and the Integer with the same value are one key); a missing key read through Item
    ''' is added with Nothing, as the original does.</summary>
    <ProgId("Scripting.Dictionary")>
    Public Class Dictionary
        Implements IDictionary

        Private m_compare As CompareMethod = CompareMethod.BinaryCompare
        Private m_map As New System.Collections.Generic.Dictionary(Of Object, Integer)(New KeyComparer(CompareMethod.BinaryCompare))
        Private ReadOnly m_keys As New List(Of Object)
        Private ReadOnly m_items As New List(Of Object)
        Private Shared ReadOnly NothingKey As New Object

        ''' <summary>The key as it is compared: numbers as Double, Nothing as one fixed object.</summary>
        Private Shared Function Normal(ByVal key As Object) As Object
            If key Is Nothing Then Return NothingKey
            Select Case Type.GetTypeCode(key.GetType())
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                     TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    Return Convert.ToDouble(key)
            End Select
            Return key
        End Function

        Private Function IndexOf(ByVal key As Object) As Integer
            Dim i As Integer
            If m_map.TryGetValue(Normal(key), i) Then Return i
            Return -1
        End Function

        Private Sub Append(ByVal key As Object, ByVal item As Object)
            m_map.Add(Normal(key), m_keys.Count)
            m_keys.Add(key)
            m_items.Add(item)
        End Sub

        Default Public Property Item(ByVal Key As Object) As Object Implements IDictionary.Item
            Get
                Dim i As Integer = IndexOf(Key)
                If i < 0 Then
                    Append(Key, Nothing)
                    Return Nothing
                End If
                Return m_items(i)
            End Get
            Set(ByVal value As Object)
                Dim i As Integer = IndexOf(Key)
                If i < 0 Then
                    Append(Key, value)
                Else
                    m_items(i) = value
                End If
            End Set
        End Property

        Public ReadOnly Property Count() As Integer Implements IDictionary.Count
            Get
                Return m_keys.Count
            End Get
        End Property

        ''' <summary>Can be changed only while the dictionary is empty, as the original.</summary>
        Public Property CompareMode() As CompareMethod Implements IDictionary.CompareMode
            Get
                Return m_compare
            End Get
            Set(ByVal value As CompareMethod)
                If m_keys.Count > 0 Then Throw New InvalidOperationException("Invalid procedure call or argument")
                m_compare = value
                m_map = New System.Collections.Generic.Dictionary(Of Object, Integer)(New KeyComparer(value))
            End Set
        End Property

        Public Sub Add(ByVal Key As Object, ByVal Item As Object) Implements IDictionary.Add
            If IndexOf(Key) >= 0 Then Throw New ArgumentException("This key is already associated with an element of this collection")
            Append(Key, Item)
        End Sub

        Public Function Exists(ByVal Key As Object) As Boolean Implements IDictionary.Exists
            Return IndexOf(Key) >= 0
        End Function

        ''' <summary>
        ''' Unlike the Scripting runtime's Dictionary, which a For Each walks key by key, this class
        ''' does not implement IEnumerable itself, so callers get the keys only through this array
        ''' copy.
        ''' </summary>
        Public Function Keys() As Object() Implements IDictionary.Keys
            Return m_keys.ToArray()
        End Function

        Public Function Items() As Object() Implements IDictionary.Items
            Return m_items.ToArray()
        End Function

        Public Sub Remove(ByVal Key As Object) Implements IDictionary.Remove
            Dim i As Integer = IndexOf(Key)
            If i < 0 Then Throw New ArgumentException("Element not found")
            m_keys.RemoveAt(i)
            m_items.RemoveAt(i)
            m_map.Clear()
            For j As Integer = 0 To m_keys.Count - 1
                m_map.Add(Normal(m_keys(j)), j)
            Next
        End Sub

        Public Sub RemoveAll() Implements IDictionary.RemoveAll
            m_keys.Clear()
            m_items.Clear()
            m_map.Clear()
        End Sub

        ''' <summary>Compares normalised keys; strings exactly or ignoring case.</summary>
        Private Class KeyComparer
            Implements IEqualityComparer(Of Object)

            Private ReadOnly m_strings As StringComparer

            Public Sub New(ByVal mode As CompareMethod)
                m_strings = If(mode = CompareMethod.BinaryCompare, StringComparer.Ordinal, StringComparer.OrdinalIgnoreCase)
            End Sub

            Public Overloads Function Equals(ByVal x As Object, ByVal y As Object) As Boolean Implements IEqualityComparer(Of Object).Equals
                If TypeOf x Is String AndAlso TypeOf y Is String Then Return m_strings.Equals(x, y)
                Return Object.Equals(x, y)
            End Function

            Public Overloads Function GetHashCode(ByVal obj As Object) As Integer Implements IEqualityComparer(Of Object).GetHashCode
                If TypeOf obj Is String Then Return m_strings.GetHashCode(obj)
                Return obj.GetHashCode()
            End Function
        End Class

    End Class

    ''' <summary>The class name the interop assembly gives the same object.</summary>
    Public Class DictionaryClass
        Inherits Dictionary
    End Class

End Namespace
