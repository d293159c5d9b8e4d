' Adds an ArcMap command that calls init with the shared application reference, runs sol, and then
' reports that the SOL table is finished. The class keeps no state of its own. The application
' reference sits in the shared m_pApp field, written by OnCreate and read by OnClick, so OnCreate
' must come first. The button's availability is computed from the shared flags bFig, bWeat and
' bWritesEnabled, which other code sets.
Option Explicit On

Imports System.Windows.Forms
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.esriSystem
Namespace SWAT_InputFileGen

<System.Runtime.InteropServices.ComVisible(True)> _
<Microsoft.VisualBasic.ComClass("08F60852-B55A-4549-AE8C-216B6B82CC6C", "95B7B6CD-3849-4FF4-9840-1BC410079126", "EE3459DE-F1D8-45B1-AF10-5F949D59FC88")> _
<System.Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdSol")> _
Public Class cmdSol
    Implements ESRI.ArcGIS.SystemUI.ICommand


#Region "Component Category Registration"
    ''' <summary>
    ''' Called during COM registration of the assembly to add this class to ArcMap's command
    ''' component category, so it can be placed on toolbars. Unreg reverses this when the assembly
    ''' is unregistered.
    ''' </summary>
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Shared Sub Reg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Shared Sub Unreg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub

#End Region

#Region "COM Registration Function(s)"
    Private ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' And binds tighter than Or, so this is (bFig And bWeat) Or bWritesEnabled. With bFig
            ' False and bWritesEnabled True, the command is enabled; with both False, it is
            ' disabled whatever bWeat holds.
            If bFig = True And bWeat = True Or bWritesEnabled = True Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
#End Region

    Public Sub New()
        MyBase.New()

    End Sub


#Region "ICommand Implementation"

    Private ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            Return 0
        End Get
    End Property
    Private ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write Soil Data (.sol)"
        End Get
    End Property
    Private ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "SWAT Tools"
        End Get
    End Property
    Private ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
            Return False
        End Get
    End Property
    Private ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            Return 0
        End Get
    End Property
    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            Return Nothing
        End Get
    End Property
    Private ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            Return Nothing
        End Get
    End Property
    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "Write Soil Data"
        End Get
    End Property
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' init receives the application reference saved by OnCreate before sol runs, so the two
        ' calls must stay in this order.
        init(m_pApp)
        sol()
        MsgBox("Finished writing SOL table.", MsgBoxStyle.Information, "ArcSWAT")
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' DirectCast throws if the hook is not an IApplication, so this command only works inside
        ' an ArcGIS framework application.
        m_pApp = DirectCast(hook, ESRI.ArcGIS.Framework.IApplication)
    End Sub

    Private ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Return Nothing
        End Get
    End Property

#End Region

End Class

End Namespace
