' Stand-in for ArcGIS's registration tool ESRIRegAsm.exe, which the parts' installers
' (Installation_config) start as: ESRIRegAsm "<folder>\<part>.dll" /p:Desktop [/u] /s.
' It calls the DLL's ComRegisterFunction (with /u: ComUnregisterFunction) methods with the regKey
' HKEY_CLASSES_ROOT\CLSID\{guid}, as the start does (stubs/ArcMap, Parts.vb, whose GuidOf it uses),
' and prints the component categories each class registers in. Exit code 0; 1 when the DLL can't
' be loaded or a method fails.

Imports ESRI.ArcGIS.ADF.CATIDs

Module Program

    Function Main(ByVal args() As String) As Integer
        If args.Length = 0 Then
            Console.Error.WriteLine("Usage: ESRIRegAsm <dll> /p:Desktop [/u] [/s]")
            Return 1
        End If
        Dim sDll As String = Path.GetFullPath(args(0).Replace("\"c, Path.DirectorySeparatorChar))
        ' Put where ArcGIS's setup puts it, the tool takes the start and ArcObjects from the DLL's folder.
        AddHandler AppDomain.CurrentDomain.AssemblyResolve,
            Function(sender As Object, e As ResolveEventArgs) As Assembly
                For Each sExt As String In {".dll", ".exe"}
                    Dim sFile As String = Path.Combine(Path.GetDirectoryName(sDll), New AssemblyName(e.Name).Name & sExt)
                    If File.Exists(sFile) Then Return Assembly.LoadFrom(sFile)
                Next
                Return Nothing
            End Function
        Return Register(sDll, Array.Exists(args, Function(a) a.ToLowerInvariant() = "/u"))
    End Function

    Private Function Register(ByVal sDll As String, ByVal bUnregister As Boolean) As Integer
        Dim types() As Type
        Try
            types = Assembly.LoadFrom(sDll).GetTypes()
        Catch ex As ReflectionTypeLoadException
            types = ex.Types
        Catch ex As Exception
            Console.Error.WriteLine("ESRIRegAsm: can't load " & sDll & ": " & ex.Message)
            Return 1
        End Try
        Dim categories As New Dictionary(Of String, ComponentCategory) From {
            {"MxCommands", MxCommands.Category}, {"MxCommandBars", MxCommandBars.Category}, {"MxExtension", MxExtension.Category}}
        Dim tAttribute As Type = If(bUnregister, GetType(ComUnregisterFunctionAttribute), GetType(ComRegisterFunctionAttribute))
        Dim iResult As Integer = 0
        For Each t As Type In types
            If t Is Nothing OrElse Not t.IsClass OrElse Not t.IsVisible Then Continue For
            For Each m As MethodInfo In t.GetMethods(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static)
                If Not m.IsDefined(tAttribute, False) Then Continue For
                Dim guid As String = ArcMap.Parts.GuidOf(t)
                Try
                    m.Invoke(Nothing, New Object() {"HKEY_CLASSES_ROOT\CLSID\{" & guid & "}"})
                Catch ex As TargetInvocationException
                    Console.Error.WriteLine("ESRIRegAsm: " & t.FullName & ": " & ex.InnerException.Message)
                    iResult = 1
                    Continue For
                End Try
                If bUnregister Then
                    Console.WriteLine("Unregistered " & t.FullName & " {" & guid & "}")
                Else
                    Dim found As New List(Of String)
                    For Each c As KeyValuePair(Of String, ComponentCategory) In categories
                        If c.Value.Clsids.Contains(guid) Then found.Add(c.Key)
                    Next
                    Console.WriteLine("Registered " & t.FullName & " {" & guid & "} in " & String.Join(", ", found))
                End If
            Next
        Next
        Return iResult
    End Function

End Module
