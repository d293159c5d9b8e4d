Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ADF.CATIDs

Namespace SWAT_InputFileEdit
''' <summary>
''' The three GUIDs are the COM class, interface and event IDs. The ProgId is the string that
''' mnuEditInputTables uses for its item 4, so changing either one breaks that menu entry and any
''' existing registration.
''' </summary>
<ComClass("BAEC1410-5DFA-4C85-BF02-9E83B8439BD5", "156511EA-6391-4397-9222-43416302B2FD", "CED12A97-4C98-416B-8D75-CAF66073BAEB")> _
<ProgId("SWAT_InputFileEdit.cmdReservoirs")> _
Public Class cmdReservoirs
    Implements ICommand

#Region "Component Category Registration"
    ''' <summary>
    ''' COM registration calls this with the class's registry key. MxCommands.Register adds the
    ''' class to the ArcMap commands category so the application can find it.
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
    ''' Empty getters like this return the type's default value (0, Nothing or False), so the
    ''' command has no bitmap, help or tooltip.
    ''' </summary>
    Public ReadOnly Property Bitmap As Integer Implements ICommand.Bitmap
        Get

        End Get
    End Property

    Public ReadOnly Property Caption As String Implements ICommand.Caption
        Get
            ' Caption is the text the user sees on the menu item. Name below identifies the
            ' command.
            Return "Reservoirs"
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

    Public ReadOnly Property Name As String Implements ICommand.Name
        Get
            Return "Reservoirs"
        End Get
    End Property

    Public ReadOnly Property Enabled As Boolean Implements ICommand.Enabled
        Get
            ' The command is enabled only while bSetup is True. Otherwise the getter ends without
            ' a Return, which yields False and greys the item out.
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

    Public Sub OnClick() Implements ICommand.OnClick

        ' Every click builds a new form and replaces whatever frmSelResForm held. ShowDialog is
        ' modal, so OnClick returns only after the user closes the form.
        frmSelResForm = New frmSelRes
        frmSelResForm.ShowDialog()

    End Sub

    ''' <summary>
    ''' The hook, the application object passed in at creation, is not kept by this command.
    ''' </summary>
    Public Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate

    End Sub

    Public ReadOnly Property Tooltip As String Implements ICommand.Tooltip
        Get

        End Get
    End Property

End Class
End Namespace
