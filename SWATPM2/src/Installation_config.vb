' Registers and unregisters the SWAT_PM2.dll add-in that sits beside this installer assembly, as
' custom actions run by a setup program. Install and Uninstall each look for the registration
' executable in one of two fixed Common Files folders. Each then builds a quoted DLL path plus
' switches and hands them to ExecuteCommand, which runs the tool without a window and returns its
' exit code. Afterwards each writes an Install_State value under HKEY_LOCAL_MACHINE, so the
' process needs write access to that key.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections
Imports System.ComponentModel
Imports System.Configuration.Install
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Reflection
Imports System.Drawing
Imports System.IO
Imports System.Runtime.InteropServices
''' <summary>
''' RunInstaller(True) lets installer tools and setup custom actions find and create this class.
''' </summary>
<RunInstaller(True)> Public Class Installation_config
    Inherits Installer

#Region " Component Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Installer overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

#End Region

    Public Overrides Sub Install(ByVal stateSaver As System.Collections.IDictionary)
        Try
            ' The base install runs first, before the add-in registration.
            MyBase.Install(stateSaver)
            Dim fileobject As Scripting.FileSystemObject
            ' The object is late-bound and used only for its FileExists checks.
            fileobject = CreateObject("Scripting.FileSystemObject")
            Dim executingAssemblyFilePath As String = Assembly.GetExecutingAssembly.Location
            ' The trailing backslash lets file names be appended directly; e.g. an assembly at
            ' D:\App\Setup.dll gives "D:\App\".
            Dim asmFolder As String = System.IO.Path.GetDirectoryName(executingAssemblyFilePath) + "\"
            Dim ESRIRegAsm As String
            ' The x86 folder is checked first, so when both copies exist that one is used.
            If fileobject.FileExists("C:\Program Files (x86)\Common Files\ArcGIS\bin\ESRIRegAsm.exe") Then
                ESRIRegAsm = """C:\Program Files (x86)\Common Files\ArcGIS\bin\ESRIRegAsm.exe"""
            ElseIf fileobject.FileExists("C:\Program Files\Common Files\ArcGIS\bin\ESRIRegAsm.exe") Then
                ESRIRegAsm = """C:\Program Files\Common Files\ArcGIS\bin\ESRIRegAsm.exe"""
            Else
                MsgBox("Unable to find 'ESRIRegAsm.exe' in 'C:\Program Files (x86)\Common Files\ArcGIS\bin\' or in 'C:\Program Files (x86)\Common Files\ArcGIS\bin\'. Please put 'ESRIRegAsm.exe' in one of hose two folders in order to install.", MsgBoxStyle.Information, "ArcSWAT")
                ' Returning here skips both the registration and the registry write.
                Exit Sub
            End If
            Dim dllPath As String = asmFolder + "SWAT_PM2.dll"
            Dim param As String = " /p:Desktop /s"
            ' The quotes keep a folder containing spaces as one argument; with the example folder,
            ' args becomes "D:\App\SWAT_PM2.dll" /p:Desktop /s.
            Dim args As String = """" & dllPath & """" & param
            ' Waits at most 10000 ms, that is 10 seconds, for the tool to finish.
            Dim exitCode As Integer = ExecuteCommand(ESRIRegAsm, args, 10000)
            ' Any nonzero exit code stops here, so Install_State is set to Installed only after a
            ' zero exit code.
            If exitCode <> 0 Then
                MsgBox("Registration of 'SWAT_PM2.dll' failed with exit code " & exitCode & ".", MsgBoxStyle.Information, "ArcSWAT")
                Exit Sub
            End If
            ' The inner Try gives a registry failure its own titled error box instead of the
            ' generic message below.
            Try
                Registry.SetValue("HKEY_LOCAL_MACHINE\Software\GarteVan\ArcSWAT", "Install_State", "Installed")
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Install Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors Install with the /u switch added, and writes "Uninstalled" whatever exit code the
    ''' tool returns.
    ''' </summary>
    Overrides Public Sub Uninstall(ByVal savedState As IDictionary)
        Try
            MyBase.Uninstall(savedState)
            Dim fileobject As Scripting.FileSystemObject
            fileobject = CreateObject("Scripting.FileSystemObject")
            Dim executingAssemblyFilePath As String = Assembly.GetExecutingAssembly.Location
            Dim asmFolder As String = System.IO.Path.GetDirectoryName(executingAssemblyFilePath) + "\"
            Dim ESRIRegAsm As String
            If fileobject.FileExists("C:\Program Files (x86)\Common Files\ArcGIS\bin\ESRIRegAsm.exe") Then
                ESRIRegAsm = """C:\Program Files (x86)\Common Files\ArcGIS\bin\ESRIRegAsm.exe"""
            ElseIf fileobject.FileExists("C:\Program Files\Common Files\ArcGIS\bin\ESRIRegAsm.exe") Then
                ESRIRegAsm = """C:\Program Files\Common Files\ArcGIS\bin\ESRIRegAsm.exe"""
            Else
                MsgBox("Unable to find 'ESRIRegAsm.exe' in 'C:\Program Files (x86)\Common Files\ArcGIS\bin\' or in 'C:\Program Files (x86)\Common Files\ArcGIS\bin\'. Please put 'ESRIRegAsm.exe' in one of hose two folders in order to install.", MsgBoxStyle.Information, "ArcSWAT")
                Exit Sub
            End If
            Dim dllPath As String = asmFolder + "SWAT_PM2.dll"
            Dim param As String = " /p:Desktop /u /s"
            Dim args As String = """" & dllPath & """" & param
            Dim exitCode As Integer = ExecuteCommand(ESRIRegAsm, args, 10000)
            Try
                Registry.SetValue("HKEY_LOCAL_MACHINE\Software\GarteVan\ArcSWAT", "Install_State", "Uninstalled")
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Uninstall Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Starts Command1 with Command2 as its argument string and returns the process exit code;
    ''' Timeout is in milliseconds.
    ''' </summary>
    Public Shared Function ExecuteCommand(ByVal Command1 As String, ByVal Command2 As String, ByVal Timeout As Integer) As Integer
        Try
            ' Callers pass the path wrapped in quotes, which are trimmed off here because
            ' ProcessStartInfo takes the file name separately from the arguments; backslashes are
            ' turned into forward slashes.
            Dim MyProcess As New System.Diagnostics.ProcessStartInfo(Command1.Trim(""""c).Replace("\", "/"), Command2)
            Dim ProcessObj As System.Diagnostics.Process
            MyProcess.CreateNoWindow = True
            ' UseShellExecute must be False for CreateNoWindow to take effect.
            MyProcess.UseShellExecute = False
            ProcessObj = System.Diagnostics.Process.Start(MyProcess)
            Try
                ProcessObj.WaitForExit(Timeout)
                Dim exitCode As Integer = ProcessObj.ExitCode
                Return exitCode
            Finally
                ' Close sits in Finally so the process handle is released even if reading ExitCode
                ' throws.
                ProcessObj.Close()
            End Try
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information)
        End Try
    End Function
End Class
