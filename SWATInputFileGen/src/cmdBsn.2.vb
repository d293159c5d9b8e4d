' Adds a host command that runs mWriteInputFiles.bsn and then confirms in a modal message box. The
' host calls OnCreate first, which stores its hook in m_pApp. Each OnClick passes that hook to
' mWriteInputFiles.init before calling bsn, so init must come first. Enabled reads flags that live
' outside this class. Reg and Unreg add the class to the MxCommands category, or remove it, during
' COM registration.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI

Namespace SWAT_InputFileGen
''' <summary>
''' These three GUIDs are the class, interface and event IDs. Changing any one gives the command a
''' new COM identity, so registry entries made under the old value no longer match.
''' </summary>
<ComClass("740087D4-2DB1-4D1C-B521-EE6F4AC0F3CF", "DE8D2D82-05D0-45E4-AAD0-8AEFC23F1E8C", "BE8FC6CC-ADE8-4020-BC8D-052561DFCF97")> _
<ProgId("SWAT_InputFileGen.cmdBsn")> Public Class cmdBsn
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
    ''' The getter has no Return, so it yields 0, the Integer default. HelpContextID, HelpFile,
    ''' Message and Tooltip below likewise yield 0 or Nothing.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write Watershed General Data (.bsn)"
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
    ''' And binds tighter than Or. For example, bSwq True, bWeat False and bWritesEnabled False
    ''' gives False, while bWritesEnabled True gives True whatever the other two are.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            'True if Swq, Weather should have been written or WritesEnabled is true
            Return (bSwq And bWeat Or bWritesEnabled)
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
            Return "Write Watershed General Data (.BSN)"
        End Get
    End Property
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' The extra parentheses make VB pass m_pApp by value, so init cannot reassign the stored
        ' hook even if its parameter is ByRef.
        mWriteInputFiles.init((m_pApp))
        mWriteInputFiles.bsn()
        ' Shown once bsn returns, without checking any result. An exception from init or bsn
        ' leaves before this line runs.
        MsgBox("Finished writing BSN table.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "ArcSWAT")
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
