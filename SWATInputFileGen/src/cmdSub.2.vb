' Provides an ArcMap command in the SWAT Tools category whose click hands the stored application
' hook to init, runs subb and then confirms completion in a message box. OnCreate must run before
' OnClick, because it stores the hook that init receives. Whether the button is available depends
' only on flags shared with the other commands and set elsewhere.
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.SystemUI
Imports System.Runtime.InteropServices

Namespace SWAT_InputFileGen
' ************************************************************************
'' <summary>
'' Write subbasin general data (.sub)
'' </summary>
' ************************************************************************
<ComClass("E35BAA50-4FCD-447D-A98C-8126313CAFC6", "F7EBD691-9013-4D7B-8F7D-FAA77CD337CB", "6842E66E-784D-447C-A9B7-6D79C50A32BB"), ProgId("SWAT_InputFileGen.cmdSub")> _
Public Class cmdSub : Implements ICommand

    ''' <summary>
    ''' Runs when the assembly is registered for COM and adds the class to the ArcMap command
    ''' category, so it can be placed on a toolbar. Unreg reverses this when the assembly is
    ''' unregistered.
    ''' </summary>
    <ComRegisterFunction()> Overloads Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> Overloads Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' Getters left empty return their type's default, so this command supplies no bitmap, check
    ''' state, help or message.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ICommand.Bitmap
        Get
        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ICommand.Caption
        Get
            Caption = "Write Subbasin General Data (.sub)"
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
    ''' Enabled keeps its default of False unless the condition holds. For example, once Write All
    ''' has led to bWritesEnabled being set, the button is on even while bWgn is still False.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ICommand.Enabled
        Get
            'Subbasin
            If (bWgn And bWeat) Or bWritesEnabled Then Enabled = True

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
            Name = "Write Subbasin General Data"
        End Get
    End Property

    ''' <summary>
    ''' No result is checked, so the message appears whenever subb returns without raising an error.
    ''' </summary>
    Public Sub OnClick() Implements ICommand.OnClick

        init(m_pApp)

        subb()
        MsgBox("Finished writing SUB table.", MsgBoxStyle.Information, "ArcSWAT")

    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate

        ' The hook is kept in a shared variable, so init receives whichever application object was
        ' stored last.
        m_pApp = hook

    End Sub

    ''' <summary>
    ''' Empty like Message, so it returns Nothing.
    ''' </summary>
    Public ReadOnly Property Tooltip() As String Implements ICommand.Tooltip
        Get
        End Get
    End Property

End Class
End Namespace
