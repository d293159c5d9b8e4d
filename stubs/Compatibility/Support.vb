' Stand-in for Microsoft.VisualBasic.Compatibility.VB6.Support (VB6 compatibility library): the members the parts call.

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Partial Public Module Support

        ''' <summary>The instance handle of the process's main module (the entry assembly's).</summary>
        Public Function GetHInstance() As IntPtr
            Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetEntryAssembly()
            If asm Is Nothing Then asm = System.Reflection.Assembly.GetExecutingAssembly()
            Return Marshal.GetHINSTANCE(asm.ManifestModule)
        End Function

    End Module

End Namespace
