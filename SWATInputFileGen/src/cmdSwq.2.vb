' Provides an ArcMap command in the SWAT Tools category whose click passes the stored application
' hook to init, runs swq and reports completion in a message box. OnCreate has to store the hook
' first, because OnClick depends on it. The button's availability is derived entirely from flags
' that are shared with the other commands and set elsewhere.
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports System.Runtime.InteropServices
Imports System.Math
Namespace SWAT_InputFileGen
' ************************************************************************
'' <summary>
'' Write stream water quality data (.swq)
'' </summary>
' ************************************************************************
<ComClass("4DE4986F-979F-4B0C-A9DF-CE6451D98C19", "BCC710B8-C9B5-4CD8-96CE-66CD0A6E369F", "CBA18B89-0899-4CB9-8EC5-39C8245AE5DD"), ProgId("SWAT_InputFileGen.cmdSwq")> _
Public Class cmdSwq : Implements ICommand

    ''' <summary>
    ''' Called during COM registration to list the class in the ArcMap command category. Unreg
    ''' removes it when the assembly is unregistered.
    ''' </summary>
    <ComRegisterFunction()> Overloads Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> Overloads Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' An empty getter returns the default value, here 0, so no bitmap is supplied.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ICommand.Bitmap
        Get
        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ICommand.Caption
        Get
            Caption = "Write Stream Water Quality Data (.swq)"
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
    ''' If the test fails, Enabled is never assigned and reads False. With bPnd and bWeat both True,
    ''' the button turns on; it also turns on when bWritesEnabled alone is True.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ICommand.Enabled
        Get
            'Stream Water Quality
            If (bPnd And bWeat) Or bWritesEnabled Then Enabled = True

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
            Name = "stream water quality data"
        End Get
    End Property

    ''' <summary>
    ''' init always runs before swq. The finish message is shown without any success check.
    ''' </summary>
    Public Sub OnClick() Implements ICommand.OnClick

        init(m_pApp)

        swq()
        MsgBox("Finished writing SWQ table.", MsgBoxStyle.Information, "ArcSWAT")
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate

        ' The hook set here is the same shared value used by init in OnClick.
        m_pApp = hook

    End Sub

    ''' <summary>
    ''' Returns Nothing, as do Message and HelpFile.
    ''' </summary>
    Public ReadOnly Property Tooltip() As String Implements ICommand.Tooltip
        Get
        End Get
    End Property

End Class
End Namespace
