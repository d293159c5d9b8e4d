' Adds a host command that runs mWriteInputFiles.rte and confirms with a modal message. OnCreate
' saves the host hook in m_pApp. OnClick feeds it to mWriteInputFiles.init before calling rte, so
' init must precede the writer. Enabled reads flags defined elsewhere. Reg and Unreg place the
' class in the MxCommands category, or remove it, at COM registration.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI

Namespace SWAT_InputFileGen
<ComClass("DE8B98EF-833D-45A1-8813-21A3933A08D0", "6907FB89-7DBD-4A03-B67E-AF1F8655D0ED", "E462F56C-CCF4-4C40-AFC4-64E05565526A")> _
<ProgId("SWAT_InputFileGen.cmdRte")> Public Class cmdRte
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "Registration"
    ''' <summary>
    ''' Runs during COM registration with this class's key. ComVisible(False) hides it from COM
    ''' clients.
    ''' </summary>
    <ComVisible(False)> _
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ESRI.ArcGIS.Utility.CATIDs.MxCommands.Register(regKey)
    End Sub

    <ComVisible(False)> _
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ESRI.ArcGIS.Utility.CATIDs.MxCommands.Unregister(regKey)
    End Sub
#End Region

    Public Sub New()
        ' Constructor
    End Sub

    ''' <summary>
    ''' Returns 0, the Integer default, because the getter is empty. HelpContextID, HelpFile,
    ''' Message and Tooltip likewise return 0 or Nothing.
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
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Evaluated as (bHru And bWeat) Or bWritesEnabled. For example, bHru True, bWeat False and
    ''' bWritesEnabled False gives False, and bWritesEnabled True gives True on its own.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            'True if Hru, Weather should have been written or WritesEnabled is true
            Return (bHru And bWeat Or bWritesEnabled)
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
        ' The extra parentheses pass m_pApp by value, so init cannot reassign the stored hook.
        mWriteInputFiles.init((m_pApp))
        mWriteInputFiles.rte()
        ' Shown once rte returns, without checking any result. An exception from init or rte skips
        ' it.
        MsgBox("Finished writing RTE table.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "ArcSWAT")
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
