Imports System.ComponentModel
Imports System.Collections
Imports System.Configuration.Install
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Namespace SWAT_PM

''' <summary>
''' RunInstaller(True) lets installer tools such as InstallUtil or setup custom actions find and run
''' this class.
''' </summary>
<RunInstaller(True)> Public Class Installation_config
    Inherits System.Configuration.Install.Installer

#Region " Component Designer generated code "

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

#End Region


    ''' <summary>
    ''' SetCodeBase records the assembly's file location, so COM can load it from the install
    ''' folder. Every failure is shown in a message box and not rethrown, so setup continues and is
    ''' not rolled back.
    ''' </summary>
    Public Overrides Sub Install(ByVal stateSaver As System.Collections.IDictionary)
        Dim regsrv As New RegistrationServices
        Try
            Call MyBase.Install(stateSaver)

            'register component with ESRI Extensions Categories
            If Not regsrv.RegisterAssembly(Me.GetType.Assembly, AssemblyRegistrationFlags.SetCodeBase) Then
                Throw New InstallException("COM registration failed.  Some or all of the application classes are not properly registered in the ESRI component categories.")
            End If

        Catch exInstall As Exception
            MessageBox.Show(exInstall.Message, "Install Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Mirrors Install. Errors are only reported, so removal still completes even when
    ''' unregistration fails.
    ''' </summary>
    Public Overrides Sub Uninstall(ByVal savedState As IDictionary)
        Dim regsrv As New RegistrationServices
        Try
            MyBase.Uninstall(savedState)

            'unregister component from ESRI component categories
            If Not regsrv.UnregisterAssembly(Me.GetType.Assembly) Then
                Throw New InstallException("COM unregistration failed.  Some or all of the application classes were not properly removed from the ESRI component categories.")
            End If

        Catch exUninstall As Exception
            MessageBox.Show(exUninstall.Message, "Uninstall Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

End Class
End Namespace
