' The stand-in of ArcMap (the start): the .mxd file, a small XML of the layers' names and each extension's saved values.

Imports ESRI.ArcGIS.esriSystem

Public Module MxdFile

    ''' <summary>Writes the map's layers and, for each extension with IPersistVariant, its ID and
    ''' the values its Save wrote.</summary>
    Public Sub Write(ByVal path As String, ByVal doc As ArcMapDocument, ByVal extensions As List(Of Object))
        Dim root As New XElement("mxd")
        Dim map As New XElement("map", New XAttribute("name", doc.Map.Name))
        For Each layer As Object In doc.Map.LayerList
            map.Add(New XElement("layer", New XAttribute("name", ArcMapMap.LayerName(layer))))
        Next
        root.Add(map)
        For Each ext As Object In extensions
            Dim pv As IPersistVariant = TryCast(ext, IPersistVariant)
            If pv Is Nothing Then Continue For
            Dim stream As New VariantStream
            Dim id As String
            Try
                id = CStr(pv.ID.Value)
                pv.Save(stream)
            Catch ex As Exception
                Parts.ShowError(ex)
                Continue For
            End Try
            Dim e As New XElement("extension", New XAttribute("id", id))
            For Each v As Object In stream.Values
                If v Is Nothing Then
                    e.Add(New XElement("value", New XAttribute("type", "Nothing")))
                Else
                    e.Add(New XElement("value", New XAttribute("type", Type.GetTypeCode(v.GetType()).ToString()), Convert.ToString(v, CultureInfo.InvariantCulture)))
                End If
            Next
            root.Add(e)
        Next
        root.Save(path)
    End Sub

    ''' <summary>Reads the layers into the document (as named layers) and gives back each
    ''' extension's values by its ID (any case).</summary>
    Public Function Read(ByVal path As String, ByVal doc As ArcMapDocument) As Dictionary(Of String, VariantStream)
        Dim root As XElement = XElement.Load(path, LoadOptions.PreserveWhitespace)
        doc.Clear()
        Dim map As XElement = root.Element("map")
        If map IsNot Nothing Then
            doc.Map.Name = CStr(map.Attribute("name"))
            For Each layer As XElement In map.Elements("layer")
                doc.Map.LayerList.Add(New ArcMapNamedLayer(CStr(layer.Attribute("name"))))
            Next
        End If
        Dim streams As New Dictionary(Of String, VariantStream)(StringComparer.OrdinalIgnoreCase)
        For Each e As XElement In root.Elements("extension")
            Dim stream As New VariantStream
            For Each v As XElement In e.Elements("value")
                Dim type As String = CStr(v.Attribute("type"))
                If type = "Nothing" Then
                    stream.Write(Nothing)
                ElseIf type = "DBNull" Then
                    stream.Write(DBNull.Value)
                Else
                    Dim code As TypeCode = CType([Enum].Parse(GetType(TypeCode), type), TypeCode)
                    stream.Write(Convert.ChangeType(v.Value, code, CultureInfo.InvariantCulture))
                End If
            Next
            streams(CStr(e.Attribute("id"))) = stream
        Next
        Return streams
    End Function

End Module
