' Adds a host command that runs mWriteInputFiles.gw and then shows a modal confirmation. The hook
' received in OnCreate is kept in m_pApp. At the start of every click it is handed to
' mWriteInputFiles.init, ahead of gw. Enabled reads flags kept outside this class. Reg and Unreg
' place the class in the MxCommands category, or remove it, at COM registration.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI

Namespace SWAT_InputFileGen
''' <summary>
''' The ProgId ends in cmdGW while the class is cmdGw. The ProgId string, not the class name, is
''' what gets registered, so renaming either one does not change the other.
''' </summary>
<ComClass("7D99B162-A586-49D5-B260-05DB71079506", "4E878C5E-B337-4253-B5B5-D92B72DB3577", "DF678E08-F52E-4368-818D-0D4733EB2BE3")> _
<ProgId("SWAT_InputFileGen.cmdGW")> Public Class cmdGw
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "Registration"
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
    ''' The getter has no Return, so it gives 0. HelpFile, HelpContextID, Message and Tooltip give 0
    ''' or Nothing likewise.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write Groundwater Data (.gw)"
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
    ''' Read as (bRte And bWeat) Or bWritesEnabled. For example, bRte True, bWeat False and
    ''' bWritesEnabled False gives False, and setting bWritesEnabled True turns it True.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            'True if Rte, Weather should have been written or WritesEnabled is true
            Return (bRte And bWeat Or bWritesEnabled)
        End Get
    End Property
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
        End Get
    End Property
    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
        End Get
    End Property
    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
        End Get
    End Property
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "Groundwater Data"
        End Get
    End Property
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' The doubled parentheses pass m_pApp by value, so init cannot overwrite the stored hook.
        mWriteInputFiles.init((m_pApp))
        mWriteInputFiles.gw()
        ' Shown after gw returns, without checking any result. An exception from init or gw skips
        ' it.
        MsgBox("Finished writing GW table.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "ArcSWAT")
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
