' Adds the SWAT Tools command that writes pond data. ArcMap calls OnCreate, which saves the hook
' in the shared m_pApp. Each click first calls init with that hook and then runs pnd, so the hook
' must already be stored. Enabled combines shared flags, with bChm as this command's own flag.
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
''' COM and ArcMap locate this command through its GUID and ProgId, which are unique among the
''' command classes shown.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)> <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> <System.Runtime.InteropServices.Guid("8CC4EDEF-F18D-4269-BC78-981A86017A18")> <System.Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdPnd")> <Microsoft.VisualBasic.ComClass("8CC4EDEF-F18D-4269-BC78-981A86017A18", "0927FB7F-461E-4584-ABD4-09C55F1C68AF", "555EEF4F-7DA9-41A8-9437-842C1BCCD502")> Public Class cmdPnd : Implements ESRI.ArcGIS.SystemUI.ICommand

    Public Sub New()
        MyBase.New()
    End Sub


    ''' <summary>
    ''' Called when the assembly is registered for COM and puts the command in the ArcMap commands
    ''' category.
    ''' </summary>
    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' With no Return in the getter, Bitmap yields 0, so the command has no image; the other empty
    ''' getters return False or Nothing.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write Pond Data (.pnd)"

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
            ' Parsed as (bChm And bWeat) Or bWritesEnabled, so bWritesEnabled True enables the
            ' command even when bChm and bWeat are both False.
            If bChm = True And bWeat = True Or bWritesEnabled = True Then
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
            Return "Pond Data"

        End Get
    End Property
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        init(m_pApp)
        ' The completion message follows as soon as pnd returns, and no result is tested.
        pnd()
        MsgBox("Finished writing PND table.", MsgBoxStyle.Information, "ArcSWAT")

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
