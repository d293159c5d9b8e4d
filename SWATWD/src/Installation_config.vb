' Registers SWAT_WD.dll with ArcGIS Desktop during setup and unregisters it on removal, using
' ESRIRegAsm.exe found in the Common Files ArcGIS bin folder. Install and Uninstall each locate
' the tool, build a quoted command line pointing at the DLL beside this assembly, and run it
' through ExecuteCommand, which waits up to a timeout and returns the exit code or -1. Install
' turns a non-zero exit code into an InstallException, which is rethrown so the setup fails. Other
' errors in either override are shown in a message box and swallowed, so setup carries on.
Imports System.Security.Permissions
Imports System.IO
Imports System.Configuration
Imports System.Diagnostics
Imports System.Reflection

<System.ComponentModel.RunInstaller(True)>
Public Class Installation_config
    Inherits System.Configuration.Install.Installer

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

    Public Overrides Sub Install(ByVal stateSaver As System.Collections.IDictionary)

        Try
            ' The base installer runs first, so a failure there reaches the Catch blocks before
            ' any registration is tried.
            MyBase.Install(stateSaver)

            Dim fileSys As New Scripting.FileSystemObject
            Dim Executable As String
            Dim ESRIRegAsm As String
            Dim Params As String
            Dim ExitCode As Integer

            Dim thisAssembly As Assembly = Assembly.GetExecutingAssembly()
            Dim assemblyPath As String = thisAssembly.Location
            ' The trailing backslash lets the DLL file name be appended directly, so SWAT_WD.dll
            ' must sit in the same folder as this installer assembly.
            Dim dllLocation As String = Path.GetDirectoryName(assemblyPath) & "\"

            ' The Program Files (x86) location is checked first, so it wins when both folders hold
            ' the tool.
            If (fileSys.FileExists("C:\Program Files (x86)\Common Files\ArcGIS\bin\ESRIRegAsm.exe")) Then
                ' The path is stored wrapped in quotes; ExecuteCommand trims them off before
                ' starting the process.
                ESRIRegAsm = """C:\Program Files (x86)\Common Files\ArcGIS\bin\ESRIRegAsm.exe"""
            ElseIf (fileSys.FileExists("C:\Program Files\Common Files\ArcGIS\bin\ESRIRegAsm.exe")) Then
                ESRIRegAsm = """C:\Program Files\Common Files\ArcGIS\bin\ESRIRegAsm.exe"""
            Else
                MsgBox("Unable to find 'ESRIRegAsm.exe' in 'C:\Program Files (x86)\Common Files\ArcGIS\bin\' or in 'C:\Program Files (x86)\Common Files\ArcGIS\bin\'. Please put 'ESRIRegAsm.exe' in one of hose two folders in order to install.", MsgBoxStyle.Information, "ArcSWAT")
                ' Returning here skips registration, but the install itself still succeeds.
                Return
            End If

            Executable = dllLocation & "SWAT_WD.dll"
            Params = " /p:Desktop /s"
            ' Only the DLL path is quoted, so spaces in it survive, e.g. C:\App\SWAT_WD.dll gives
            ' "C:\App\SWAT_WD.dll" /p:Desktop /s.
            Dim Command As String = """" & Executable & """" & Params
            ' The timeout is 10000 ms. A timeout or start failure makes ExecuteCommand return -1,
            ' which is non-zero and so ends up as an InstallException below.
            ExitCode = ExecuteCommand(ESRIRegAsm, Command, 10000)
            If ExitCode <> 0 Then
                Throw New System.Configuration.Install.InstallException("ESRIRegAsm failed with exit code " & ExitCode & ".")
            End If

        Catch Ex As System.Configuration.Install.InstallException
            ' Rethrowing keeps the InstallException visible to the installer, so the setup is
            ' reported as failed instead of being swallowed by the general handler below.
            Throw
        Catch Ex As Exception
            MsgBox(Ex.Message, MsgBoxStyle.Information)
        End Try
    End Sub

    Public Overrides Sub Uninstall(savedState As System.Collections.IDictionary)

        Try
            MyBase.Uninstall(savedState)
            Dim fileSys As New Scripting.FileSystemObject
            Dim Executable As String
            Dim ESRIRegAsm As String
            Dim Params As String
            Dim ExitCode As Integer

            Dim thisAssembly As Assembly = Assembly.GetExecutingAssembly()
            Dim assemblyPath As String = thisAssembly.Location
            Dim dllLocation As String = Path.GetDirectoryName(assemblyPath) & "\"

            If (fileSys.FileExists("C:\Program Files (x86)\Common Files\ArcGIS\bin\ESRIRegAsm.exe")) Then
                ESRIRegAsm = """C:\Program Files (x86)\Common Files\ArcGIS\bin\ESRIRegAsm.exe"""
            ElseIf (fileSys.FileExists("C:\Program Files\Common Files\ArcGIS\bin\ESRIRegAsm.exe")) Then
                ESRIRegAsm = """C:\Program Files\Common Files\ArcGIS\bin\ESRIRegAsm.exe"""
            Else
                MsgBox("Unable to find 'ESRIRegAsm.exe' in 'C:\Program Files (x86)\Common Files\ArcGIS\bin\' or in 'C:\Program Files (x86)\Common Files\ArcGIS\bin\'. Please put 'ESRIRegAsm.exe' in one of hose two folders in order to install.", MsgBoxStyle.Information, "ArcSWAT")
                Return
            End If

            Executable = dllLocation & "SWAT_WD.dll"
            ' Same command as Install plus /u, which unregisters the DLL.
            Params = " /p:Desktop /u /s"
            Dim Command As String = """" & Executable & """" & Params
            ' The exit code is not checked here, so a failed unregistration does not stop the
            ' uninstall.
            ExitCode = ExecuteCommand(ESRIRegAsm, Command, 10000)

        Catch Ex As Exception
            MsgBox(Ex.Message, MsgBoxStyle.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Command1 is the program and Command2 its argument string. On any exception the message is
    ''' shown and -1 is returned.
    ''' </summary>
    Public Shared Function ExecuteCommand(Command1 As String, Command2 As String, Timeout As Integer) As Integer

        Try
            Dim ProcessInfo As ProcessStartInfo
            Dim proc As Process

            ' Surrounding double quotes are trimmed and backslashes become forward slashes before
            ' the path is used as the program name.
            ProcessInfo = New ProcessStartInfo(Command1.Trim(""""c).Replace("\", "/"), Command2)
            ProcessInfo.CreateNoWindow = True
            ' Shell execute is off and no window is created, so the tool runs directly and without
            ' a console window.
            ProcessInfo.UseShellExecute = False

            proc = Process.Start(ProcessInfo)

            ' If the process is still running after Timeout, the handle is released and the
            ' Catch returns -1.
            If Not proc.WaitForExit(Timeout) Then
                proc.Close()
                Throw New TimeoutException("The process did not exit within the timeout.")
            End If

            ' The exit code is read before Close, because Close releases the process resources
            ' that ExitCode depends on.
            ExecuteCommand = proc.ExitCode

            proc.Close()
        Catch Ex As Exception
            MsgBox(Ex.Message, MsgBoxStyle.Information)
            Return -1
        End Try
    End Function
End Class
