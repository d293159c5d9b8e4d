' Registers the add-in library with ArcGIS during setup and unregisters it on removal. Install and
' Uninstall each run the base installer step first, then look for ESRIRegAsm.exe in two fixed
' Common Files folders. They build a quoted path to SWAT_InputFileEdit.dll in the folder of the
' running assembly and hand both to ExecuteCommand, which starts the tool without a window and
' waits up to 10 seconds for its exit code. Install reports a nonzero exit code; Uninstall ignores
' it.
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports Scripting

Namespace SWAT_InputFileEdit
''' <summary>
''' RunInstaller(True) makes installer tools such as InstallUtil and setup custom actions create
''' this class and call its Install and Uninstall overrides.
''' </summary>
<System.ComponentModel.RunInstaller(True)> Public Class Installation_config
    Inherits System.Configuration.Install.Installer

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add initialization code after the call to InitializeComponent

    End Sub

    'Installer overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

    ''' <summary>
    ''' Any exception in here is caught and dropped without a message, including one from the base
    ''' Install, so registration is skipped and setup carries on.
    ''' </summary>
    Public Overrides Sub Install(ByVal stateSaver As System.Collections.IDictionary)
        ' Run the standard Install
        Dim sESRIRegAsmPath As String
        Dim sParams As String
        Dim iRtrn As Integer
        Dim sBASEPath As String
        Dim sSwitches As String
        Try
            MyBase.Install(stateSaver)

            'Find ESRIRegAsm.exe

            Dim fso As New FileSystemObject

            Dim pAssembly As [Assembly] = [Assembly].GetExecutingAssembly
            Dim pPath As String = pAssembly.Location
            ' The trailing backslash lets the DLL file name be appended directly, so the DLL is
            ' looked for beside the assembly that holds this installer.
            Dim pFolder As String = System.IO.Path.GetDirectoryName(pPath) & "\"

            ' The x86 folder is tried first, so if both copies exist that one wins; the path is
            ' stored with surrounding quotes, which ExecuteCommand strips again.
            If fso.FileExists("C:\Program Files (x86)\Common Files\ArcGIS\bin\ESRIRegAsm.exe") Then
                sESRIRegAsmPath = """C:\Program Files (x86)\Common Files\ArcGIS\bin\ESRIRegAsm.exe"""
            ElseIf fso.FileExists("C:\Program Files\Common Files\ArcGIS\bin\ESRIRegAsm.exe") Then
                sESRIRegAsmPath = """C:\Program Files\Common Files\ArcGIS\bin\ESRIRegAsm.exe"""
            Else
                ' Leaving here skips registration, but the base Install has already run, so setup
                ' still finishes.
                MsgBox("Unable to find 'ESRIRegAsm.exe' in 'C:\Program Files (x86)\Common Files\ArcGIS\bin\' or in 'C:\Program Files\Common Files\ArcGIS\bin\'. Please put 'ESRIRegAsm.exe' in one of hose two folders in order to install.", MsgBoxStyle.Information, "ArcSWAT")
                Exit Sub
            End If

            sBASEPath = pFolder & "SWAT_InputFileEdit.dll"
            sSwitches = " /p:Desktop /s"
            ' For example, with pFolder D:\App\ the arguments become
            ' "D:\App\SWAT_InputFileEdit.dll" /p:Desktop /s, and the quotes keep a path with
            ' spaces as one argument.
            sParams = """" & sBASEPath & """" & sSwitches

            ' Run "ESRIRegAsm.exe SWAT_InputFileEdit.dll /p:Desktop /s" with a 10 second timeout
            iRtrn = ExecuteCommand(sESRIRegAsmPath, sParams, 10000)
            ' ExecuteCommand returns 0 after failing with its own message, so this box appears
            ' only for a real nonzero exit code from the tool.
            If iRtrn <> 0 Then
                MsgBox("Registration of 'SWAT_InputFileEdit.dll' failed with exit code " & iRtrn & ".", MsgBoxStyle.Information, "ArcSWAT")
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Overrides Sub Uninstall(ByVal savedState As System.Collections.IDictionary)
        ' Run the standard Uninstall
        Dim sESRIRegAsmPath As String
        Dim sParams As String
        Dim iRtrn As Integer
        Dim sBASEPath As String
        Dim sSwitches As String
        Try
            ' Unlike Install, errors here are shown to the user, including those from the base
            ' Uninstall, and the tool's exit code is not checked.
            MyBase.Uninstall(savedState)


            'Find ESRIRegAsm.exe
            Dim fso As New FileSystemObject

            Dim pAssembly As [Assembly] = [Assembly].GetExecutingAssembly
            Dim pPath As String = pAssembly.Location
            Dim pFolder As String = System.IO.Path.GetDirectoryName(pPath) & "\"

            If fso.FileExists("C:\Program Files (x86)\Common Files\ArcGIS\bin\ESRIRegAsm.exe") Then
                sESRIRegAsmPath = """C:\Program Files (x86)\Common Files\ArcGIS\bin\ESRIRegAsm.exe"""
            ElseIf fso.FileExists("C:\Program Files\Common Files\ArcGIS\bin\ESRIRegAsm.exe") Then
                sESRIRegAsmPath = """C:\Program Files\Common Files\ArcGIS\bin\ESRIRegAsm.exe"""
            Else
                MsgBox("Unable to find 'ESRIRegAsm.exe' in 'C:\Program Files (x86)\Common Files\ArcGIS\bin\' or in 'C:\Program Files\Common Files\ArcGIS\bin\'. Please put 'ESRIRegAsm.exe' in one of hose two folders in order to install.", MsgBoxStyle.Information, "ArcSWAT")
                Exit Sub
            End If

            sBASEPath = pFolder & "SWAT_InputFileEdit.dll"
            sSwitches = " /p:Desktop /u /s"
            sParams = """" & sBASEPath & """" & sSwitches
            ' Run "ESRIRegAsm.exe SWAT_InputFileEdit.dll /p:Desktop /u /s" with a 10 second timeout
            iRtrn = ExecuteCommand(sESRIRegAsmPath, sParams, 10000)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Command1 is the executable path, quoted or not, Command2 the argument string and Timeout a
    ''' wait in milliseconds (callers pass 10000, i.e. 10 seconds). The result is the process exit
    ''' code, or 0 if starting or waiting throws.
    ''' </summary>
    Shared Function ExecuteCommand(Command1 As String, Command2 As String, Timeout As Integer) As Integer
        Try
            Dim ExitCode As Integer
            Dim Process As System.Diagnostics.Process
            ' Surrounding double quotes are trimmed and backslashes become forward slashes, so
            ' "C:\Program Files\Common Files\ArcGIS\bin\ESRIRegAsm.exe" turns into C:/Program
            ' Files/Common Files/ArcGIS/bin/ESRIRegAsm.exe.
            Dim ProcessInfo As New System.Diagnostics.ProcessStartInfo(Command1.Trim(""""c).Replace("\", "/"), Command2)
            ProcessInfo.CreateNoWindow = True
            ' CreateNoWindow only takes effect when UseShellExecute is False.
            ProcessInfo.UseShellExecute = False
            Process = System.Diagnostics.Process.Start(ProcessInfo)
            ' If the tool is still running after Timeout, reading ExitCode throws, and the handler
            ' shows that message. Close still runs.
            Try
                Process.WaitForExit(Timeout)
                ExitCode = Process.ExitCode
            Finally
                ' Close frees the Process object's resources but does not stop a tool that is
                ' still running.
                Process.Close()
            End Try
            ExecuteCommand = ExitCode
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information)
        End Try
    End Function

End Class
End Namespace
