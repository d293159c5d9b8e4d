' Adds a host command that runs mWriteInputFiles.chm and reports completion in a modal box.
' OnCreate keeps the host hook in m_pApp. OnClick hands that hook to mWriteInputFiles.init and
' only then calls chm, so that order must stay. Enabled depends on flags not declared here. Reg
' and Unreg put the class into the MxCommands category, or take it out, when the assembly is
' registered or unregistered for COM.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI

Namespace SWAT_InputFileGen
<ComClass("78FCAA34-A0E0-4F56-96FA-53C6BE0965F0", "AF1E53B7-FB41-42E1-8C1B-339376F3E107", "B7B1BA9B-9546-4877-B79C-6EF08F9B2098")> _
<System.Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdChm")> Public Class cmdChm
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "Registration"
    ''' <summary>
    ''' Called during COM registration with this class's registry key. ComVisible(False) keeps the
    ''' method off the COM interface.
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
    ''' The empty getter returns 0, the Integer default, so no bitmap handle is supplied. The other
    ''' empty getters below return 0 or Nothing in the same way.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write Soil Chemical Data (.chm)"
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
    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
        End Get
    End Property
    ''' <summary>
    ''' Evaluated as (bMgt And bWeat) Or bWritesEnabled. With bMgt and bWeat True and bWritesEnabled
    ''' False it gives True. With bMgt False and bWritesEnabled False it gives False.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            'True if Mgt, Weather should have been written or WritesEnabled is true
            Return (bMgt And bWeat Or bWritesEnabled)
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
            Return "soil chemical data"
        End Get
    End Property
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' Wrapping m_pApp in parentheses passes it by value, so init can't replace the stored
        ' hook.
        mWriteInputFiles.init((m_pApp))
        mWriteInputFiles.chm()
        MsgBox("Finished writing CHM table.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "ArcSWAT")
    End Sub
    ''' <summary>
    ''' m_pApp is not a member of this class. The other command classes here assign the same name in
    ''' their OnCreate, so init receives whichever hook was stored last.
    ''' </summary>
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = hook
    End Sub
    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property
End Class
End Namespace
