Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ADF.CATIDs

Namespace SWAT_InputFileEdit
''' <summary>
''' The ProgId below must match the ID that mnuEditInputTables gives for its item 5, or the menu
''' cannot place this command.
''' </summary>
<ComClass("E0705A1A-A1D3-4322-989B-0DEA93F40EB6", "F1C288DD-9010-4F95-9EC3-AEFCE542D799", "D4F710E7-03B7-4B4F-B5F0-7ED41F9ACA17")> _
<ProgId("SWAT_InputFileEdit.cmdSubbasinsData")> _
Public Class cmdSubbasinsData
    Implements ICommand

#Region "Component Category Registration"
    ''' <summary>
    ''' COM registration calls this, and MxCommands.Register files the class under the ArcMap
    ''' commands category. Unreg reverses it when the assembly is unregistered.
    ''' </summary>
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)

    End Sub
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' With no Return, the getter yields 0, so no bitmap is supplied. The other empty getters
    ''' likewise yield False or Nothing.
    ''' </summary>
    Public ReadOnly Property Bitmap As Integer Implements ICommand.Bitmap
        Get

        End Get
    End Property

    Public ReadOnly Property Caption As String Implements ICommand.Caption
        Get
            Return "Subbasins Data"
        End Get
    End Property

    Public ReadOnly Property Category As String Implements ICommand.Category
        Get
            Return "SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked As Boolean Implements ICommand.Checked
        Get

        End Get
    End Property

    Public ReadOnly Property Enabled As Boolean Implements ICommand.Enabled
        Get
            ' This returns True only when bSetup is set. In every other case it falls through to
            ' the Boolean default False, which disables the item.
            If bSetup = True Then Return True
        End Get
    End Property

    Public ReadOnly Property HelpContextID As Integer Implements ICommand.HelpContextID
        Get

        End Get
    End Property

    Public ReadOnly Property HelpFile As String Implements ICommand.HelpFile
        Get

        End Get
    End Property

    Public ReadOnly Property Message As String Implements ICommand.Message
        Get

        End Get
    End Property

    Public ReadOnly Property Name As String Implements ICommand.Name
        Get
            Return "Subbasins Data"
        End Get
    End Property

    Public Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
        ' Among the commands shown, this is the only one that keeps the hook. It stores the
        ' application object in m_pApp for code that needs it after creation.
        m_pApp = hook
    End Sub


    Public Sub OnClick() Implements ICommand.OnClick

        ' A fresh frmEditSubInput is created on every click and assigned to frmEditSubInputForm.
        ' ShowDialog blocks until the user closes it.
        frmEditSubInputForm = New frmEditSubInput
        frmEditSubInputForm.ShowDialog()

    End Sub

    Public ReadOnly Property Tooltip As String Implements ICommand.Tooltip
        Get

        End Get
    End Property

End Class
End Namespace
