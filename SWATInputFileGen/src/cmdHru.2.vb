' Adds a SWAT Tools command that writes the HRU general data when clicked. ArcMap calls OnCreate
' first, which stores the application hook in the shared m_pApp. OnClick then passes that hook to
' init before running hru, so OnClick depends on OnCreate having run. Whether the command is
' enabled depends only on shared flags, not on any state in this class.
Option Explicit On

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Runtime.InteropServices

Namespace SWAT_InputFileGen
''' <summary>
''' The class GUID and ProgId are how COM and ArcMap find this command, and each command class in
''' the assembly has its own pair.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True), _
System.Runtime.InteropServices.Guid("0552B239-A5C4-452E-842A-7A014224B18B"), _
System.Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdHru"), _
ComClass("0552B239-A5C4-452E-842A-7A014224B18B", "0518B0C2-5588-4B08-9937-14F873A59F05", "290ECDD2-F52F-4CBA-9952-F7F1FD3CCDF1"), _
System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> _
Public Class cmdHru : Implements ESRI.ArcGIS.SystemUI.ICommand

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Runs when the assembly is registered for COM and adds the class to the ArcMap commands
    ''' category so it can be placed on a toolbar.
    ''' </summary>
    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' An empty getter returns the type's default, so Bitmap is 0 and no image is supplied; the
    ''' other empty getters likewise return False or Nothing.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write HRU General Data (.hru)"

        End Get
    End Property
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "SWAT Tools"

        End Get
    End Property
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get

        End Get
    End Property
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' And binds tighter than Or, so this reads (bSub And bWeat) Or bWritesEnabled: with
            ' bSub True, bWeat False and bWritesEnabled True the command is still enabled.
            If bSub = True And bWeat = True Or bWritesEnabled = True Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get

        End Get
    End Property
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get

        End Get
    End Property
    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get

        End Get
    End Property
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "HRU General Data"

        End Get
    End Property
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' init must receive the hook before hru runs; the message box appears once hru returns,
        ' without testing any result.
        init(m_pApp)
        Call hru()
        MsgBox("Finished writing HRU table.", MsgBoxStyle.Information, "ArcSWAT")
    End Sub
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = hook
    End Sub
    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property
End Class
End Namespace
