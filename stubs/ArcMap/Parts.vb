' The stand-in of ArcMap (the start): loads the parts' DLLs and registers their classes as ArcMap's installer would.

Imports ESRI.ArcGIS.SystemUI

Public Module Parts

    ''' <summary>The host's folder: the installation folder, where the parts' DLLs lie.</summary>
    Public ReadOnly Folder As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)

    Private ReadOnly m_ByProgId As New Dictionary(Of String, Type)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly m_ByGuid As New Dictionary(Of String, Type)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly m_Commands As New Dictionary(Of Tuple(Of Type, ArcMapApplication), ICommand)

    ''' <summary>Loads every DLL of the folder and calls each class's ComRegisterFunction with its
    ''' regKey. A DLL that fails to load or has no class to register is skipped. ArcMap's own
    ''' classes with a ProgId (the editor's tools) are known by it too.</summary>
    Public Sub LoadAll()
        For Each t As Type In GetType(ESRI.ArcGIS.Editor.Editor).Assembly.GetTypes()
            If t.IsClass AndAlso Not t.IsAbstract AndAlso Attribute.IsDefined(t, GetType(ProgIdAttribute)) Then m_ByProgId(ProgIdOf(t)) = t
        Next
        For Each file As String In Directory.GetFiles(Folder, "*.dll")
            Dim types() As Type
            Try
                types = Assembly.LoadFrom(file).GetTypes()
            Catch ex As ReflectionTypeLoadException
                types = ex.Types
            Catch ex As Exception
                Continue For
            End Try
            Dim classes As New List(Of Type)
            Dim registers As New List(Of KeyValuePair(Of Type, MethodInfo))
            For Each t As Type In types
                Try
                    If t Is Nothing OrElse Not t.IsClass OrElse Not t.IsVisible Then Continue For
                    classes.Add(t)
                    For Each m As MethodInfo In t.GetMethods(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static)
                        If m.IsDefined(GetType(ComRegisterFunctionAttribute), False) Then registers.Add(New KeyValuePair(Of Type, MethodInfo)(t, m))
                    Next
                Catch ex As Exception
                End Try
            Next
            If registers.Count = 0 Then Continue For
            For Each t As Type In classes
                m_ByProgId(t.FullName) = t
                m_ByProgId(ProgIdOf(t)) = t
            Next
            For Each r As KeyValuePair(Of Type, MethodInfo) In registers
                Dim guid As String = GuidOf(r.Key)
                m_ByGuid(guid) = r.Key
                Try
                    r.Value.Invoke(Nothing, New Object() {"HKEY_CLASSES_ROOT\CLSID\{" & guid & "}"})
                Catch ex As Exception
                    Console.Error.WriteLine("ArcMap: registering " & r.Key.FullName & " failed: " & Inner(ex).Message)
                End Try
            Next
        Next
    End Sub

    ''' <summary>The class's GUID (upper case, no braces): the ComClass ClassID, else its Guid
    ''' attribute, else Type.GUID (else one made from the full name).</summary>
    Public Function GuidOf(ByVal t As Type) As String
        Dim cc As ComClassAttribute = CType(Attribute.GetCustomAttribute(t, GetType(ComClassAttribute)), ComClassAttribute)
        Dim g As String
        If cc IsNot Nothing AndAlso Not String.IsNullOrEmpty(cc.ClassID) Then
            g = cc.ClassID
        Else
            Dim ga As GuidAttribute = CType(Attribute.GetCustomAttribute(t, GetType(GuidAttribute)), GuidAttribute)
            If ga IsNot Nothing Then g = ga.Value Else g = t.GUID.ToString()
        End If
        ' Mono gives Guid.Empty as Type.GUID of a class with no Guid attribute: one from its name then.
        If New Guid(g.Trim("{"c, "}"c)) = Guid.Empty Then
            Using md5 As Security.Cryptography.MD5 = Security.Cryptography.MD5.Create()
                g = New Guid(md5.ComputeHash(Text.Encoding.UTF8.GetBytes(t.FullName))).ToString()
            End Using
        End If
        Return g.Trim("{"c, "}"c).ToUpperInvariant()
    End Function

    ''' <summary>The class's ProgId attribute, else its full name.</summary>
    Public Function ProgIdOf(ByVal t As Type) As String
        Dim p As ProgIdAttribute = CType(Attribute.GetCustomAttribute(t, GetType(ProgIdAttribute)), ProgIdAttribute)
        If p IsNot Nothing Then Return p.Value
        Return t.FullName
    End Function

    ''' <summary>The loaded class for an ID: a ProgId or full name (any case), or a "{GUID}".</summary>
    Public Function Resolve(ByVal id As String) As Type
        Dim t As Type = Nothing
        If String.IsNullOrEmpty(id) Then Return Nothing
        If id.StartsWith("{") Then
            m_ByGuid.TryGetValue(id.Trim("{"c, "}"c), t)
        Else
            m_ByProgId.TryGetValue(id, t)
        End If
        Return t
    End Function

    ''' <summary>Whether an ID (ProgId or "{GUID}") names the class.</summary>
    Public Function Fits(ByVal t As Type, ByVal id As String) As Boolean
        If id.StartsWith("{") Then Return String.Equals(GuidOf(t), id.Trim("{"c, "}"c), StringComparison.OrdinalIgnoreCase)
        Return String.Equals(ProgIdOf(t), id, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(t.FullName, id, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>The classes recorded in a component category.</summary>
    Public Function TypesIn(ByVal category As ESRI.ArcGIS.ADF.CATIDs.ComponentCategory) As List(Of Type)
        Dim list As New List(Of Type)
        For Each clsid As String In category.Clsids
            Dim t As Type = Nothing
            If m_ByGuid.TryGetValue(clsid, t) Then list.Add(t)
        Next
        Return list
    End Function

    ''' <summary>The one instance of a command class in app, created and given OnCreate(app) the first
    ''' time it is asked for; Nothing when it can't be created.</summary>
    Public Function CommandOf(ByVal t As Type, ByVal app As ArcMapApplication) As ICommand
        Dim cmd As ICommand = Nothing
        If m_Commands.TryGetValue(Tuple.Create(t, app), cmd) Then Return cmd
        ' A class registered among the commands that is no command (008's SWEditor) is left out, as ArcMap does.
        If Not GetType(ICommand).IsAssignableFrom(t) Then Return Nothing
        Try
            cmd = CType(Activator.CreateInstance(t), ICommand)
        Catch ex As Exception
            ShowError(ex)
            cmd = Nothing
        End Try
        m_Commands(Tuple.Create(t, app)) = cmd
        If cmd IsNot Nothing Then
            Try
                cmd.OnCreate(app)
            Catch ex As Exception
                ShowError(ex)
            End Try
        End If
        Return cmd
    End Function

    Private Function Inner(ByVal ex As Exception) As Exception
        While TypeOf ex Is TargetInvocationException AndAlso ex.InnerException IsNot Nothing
            ex = ex.InnerException
        End While
        Return ex
    End Function

    ''' <summary>Shows an exception from a part's code in a message box.</summary>
    Public Sub ShowError(ByVal ex As Exception)
        MessageBox.Show(Inner(ex).ToString(), "ArcMap", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>A document's path as ArcMap gives it to the parts: in the Windows form (backslashes),
    ''' which the parts' own path code expects and MONO_IOMAP maps back.</summary>
    Public Function WindowsPath(ByVal sPath As String) As String
        Return sPath.Replace("/"c, "\"c)
    End Function

End Module
