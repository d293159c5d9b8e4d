' Adds the SWAT Tools command that writes main channel data. OnCreate saves the ArcMap hook in the
' shared m_pApp. OnClick calls init with that hook and only then calls rte, so the order OnCreate,
' then OnClick, must hold. Enablement is read from shared flags, here bHru together with bWeat.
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
''' The ComClass and Guid attributes carry the same class GUID; the ProgId and GUID must stay
''' distinct from the other commands in the assembly.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)> <Microsoft.VisualBasic.ComClass("DE8B98EF-833D-45A1-8813-21A3933A08D0", "6907FB89-7DBD-4A03-B67E-AF1F8655D0ED", "E462F56C-CCF4-4C40-AFC4-64E05565526A")> <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> <System.Runtime.InteropServices.Guid("DE8B98EF-833D-45A1-8813-21A3933A08D0")> <System.Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdRte")> Public Class cmdRte : Implements ESRI.ArcGIS.SystemUI.ICommand


    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Invoked when the assembly is registered for COM, placing this command among the ArcMap
    ''' commands.
    ''' </summary>
    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' Returns the default 0, so no image is shown; Checked, HelpFile, Message and Tooltip likewise
    ''' fall back to False or Nothing.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write Main Channel Data (.rte)"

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
            ' Because And is evaluated before Or, this means (bHru And bWeat) Or bWritesEnabled:
            ' with bHru True and bWeat True the command is enabled whatever bWritesEnabled holds.
            If bHru = True And bWeat = True Or bWritesEnabled = True Then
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
            Return "Main Channel Data"

        End Get
    End Property
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        init(m_pApp)
        ' The finished message is shown once rte returns; no outcome is checked.
        Call rte()
        MsgBox("Finished writing RTE table.", MsgBoxStyle.Information, "ArcSWAT")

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
