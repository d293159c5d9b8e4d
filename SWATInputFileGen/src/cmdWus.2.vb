' Provides an ArcMap command in the SWAT Tools category whose click passes the stored hook to
' init, runs wus and confirms with a message box. OnCreate has to store the hook first, because
' OnClick uses it. Whether the button is enabled depends entirely on flags shared with the other
' commands.
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports System.Runtime.InteropServices
Imports System.Math
Namespace SWAT_InputFileGen
' ************************************************************************
'' <summary>
'' Write water use data (.wus)
'' </summary>
' ************************************************************************
<ComClass("BAA4B85D-8B10-4F44-9B3C-A8AAAAA6F671", "6C08E2E2-25FC-4D2E-888E-63AA490C0404", "3E087F80-DE0C-497A-949B-E23EA0CF1448"), ProgId("SWAT_InputFileGen.cmdWus")> _
Public Class cmdWus : Implements ICommand

    ''' <summary>
    ''' Invoked at COM registration to add the class to the ArcMap command category. Unreg removes
    ''' it again.
    ''' </summary>
    <ComRegisterFunction()> Overloads Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> Overloads Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' Empty getters yield default values, so no bitmap, check state or help is provided.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ICommand.Bitmap
        Get
        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ICommand.Caption
        Get
            Caption = "Write Water Use Data (.wus)"
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ICommand.Category
        Get
            Category = "SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ICommand.Checked
        Get
        End Get
    End Property

    ''' <summary>
    ''' Enabled stays False unless assigned. bGw and bWeat both True enable the button, and so does
    ''' bWritesEnabled on its own.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ICommand.Enabled
        Get
            'water use data
            If (bGw And bWeat) Or bWritesEnabled Then Enabled = True

        End Get
    End Property

    Public ReadOnly Property HelpContextID() As Integer Implements ICommand.HelpContextID
        Get
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ICommand.HelpFile
        Get
        End Get
    End Property

    Public ReadOnly Property Message() As String Implements ICommand.Message
        Get
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ICommand.Name
        Get
            Name = "Water Use Data"
        End Get
    End Property

    ''' <summary>
    ''' init must precede wus. The message is shown without checking any result.
    ''' </summary>
    Public Sub OnClick() Implements ICommand.OnClick

        init(m_pApp)

        wus()
        MsgBox("Finished writing WUS table.", MsgBoxStyle.Information, "ArcSWAT")

    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate

        ' Stored in a shared variable that OnClick later hands to init.
        m_pApp = hook

    End Sub

    ''' <summary>
    ''' Returns Nothing.
    ''' </summary>
    Public ReadOnly Property Tooltip() As String Implements ICommand.Tooltip
        Get
        End Get
    End Property

End Class
End Namespace
