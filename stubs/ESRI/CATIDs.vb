' Stand-in for ArcObjects (ESRI.ArcGIS.ADF.CATIDs): the component categories the parts register in.
' Register records the class (its regKey "HKEY_CLASSES_ROOT\CLSID\{guid}") in the category, where
' the host (stubs/ArcMap) finds it.

Namespace ESRI.ArcGIS.ADF.CATIDs

    Public Class ComponentCategory
        Private ReadOnly m_Clsids As New List(Of String)

        Public ReadOnly Property Clsids As List(Of String)
            Get
                Return m_Clsids
            End Get
        End Property

        ''' <summary>
        ''' Keeps the CLSID in an in-memory list here, while the ArcObjects category classes write
        ''' an Implemented Categories key under the class's registry key instead.
        ''' </summary>
        Public Sub Register(ByVal regKey As String)
            Dim clsid As String = ClsidOf(regKey)
            If Not m_Clsids.Contains(clsid) Then m_Clsids.Add(clsid)
        End Sub

        Public Sub Unregister(ByVal regKey As String)
            m_Clsids.Remove(ClsidOf(regKey))
        End Sub

        Private Shared Function ClsidOf(ByVal regKey As String) As String
            Dim s As String = regKey.Substring(regKey.LastIndexOf("\"c) + 1)
            Return s.Trim("{"c, "}"c).ToUpperInvariant()
        End Function
    End Class

    Public NotInheritable Class MxCommands
        Public Shared ReadOnly Category As New ComponentCategory
        Public Shared Sub Register(ByVal regKey As String)
            Category.Register(regKey)
        End Sub
        Public Shared Sub Unregister(ByVal regKey As String)
            Category.Unregister(regKey)
        End Sub
    End Class

    Public NotInheritable Class MxCommandBars
        Public Shared ReadOnly Category As New ComponentCategory
        Public Shared Sub Register(ByVal regKey As String)
            Category.Register(regKey)
        End Sub
        Public Shared Sub Unregister(ByVal regKey As String)
            Category.Unregister(regKey)
        End Sub
    End Class

    Public NotInheritable Class MxExtension
        Public Shared ReadOnly Category As New ComponentCategory
        Public Shared Sub Register(ByVal regKey As String)
            Category.Register(regKey)
        End Sub
        Public Shared Sub Unregister(ByVal regKey As String)
            Category.Unregister(regKey)
        End Sub
    End Class

End Namespace
