' Adds the Water Quality Data (.WWQ) command, which opens frmWwqEdit modally. The class registers
' itself in the ArcMap commands category. Its Enabled state comes only from the shared bSetup flag
' that cmdPointSource.Enabled refreshes from the project database. OnCreate stores nothing.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SystemUI
Imports SWAT_InputFileGen.mSwatFunctions

Namespace SWAT_InputFileEdit
<ProgId("SWAT_InputFileEdit.cmdWwqData"), _
 ComClass("931F1FDD-072F-402F-B76C-9767669F6142", "07FCD9EC-FE24-4447-9143-3E761CD251B9", "789C6CAE-FF47-453A-A5E9-60AFB1F5A37A")> _
Public Class cmdWwqData
    Implements ICommand
    ''' <summary>
    ''' Receives the class's registry key during COM registration and lists the class as an ArcMap
    ''' command through MxCommands.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Overloads Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Overloads Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

#Region "ICommand Members"

    Public ReadOnly Property Bitmap() As Integer Implements ICommand.Bitmap
        Get
            ' Nothing converts to 0 for an Integer, so the command has no bitmap.
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ICommand.Caption
        Get
            Caption = "Water Quality Data (.WWQ)"
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ICommand.Category
        Get

            Category = "SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ICommand.Checked
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Enabled() As Boolean Implements ICommand.Enabled
        Get
            ' With bSetup False, because no project is open or setup is not yet recorded, the
            ' command is greyed out.
            If bSetup = True Then
                Enabled = True
            Else
                Enabled = False
            End If
        End Get
    End Property

    Public ReadOnly Property HelpContextID() As Integer Implements ICommand.HelpContextID
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ICommand.HelpFile
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Message() As String Implements ICommand.Message
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ICommand.Name
        Get

            Name = "Water Quality Data (.WWQ)"
        End Get
    End Property

    Public Sub OnClick() Implements ICommand.OnClick

        ' A new form per click, stored in the shared frmWwqEditForm field; ShowDialog blocks until
        ' the user closes it.
        frmWwqEditForm = New frmWwqEdit
        frmWwqEditForm.ShowDialog()
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate

    End Sub

    Public ReadOnly Property Tooltip() As String Implements ICommand.Tooltip
        Get
            Return Nothing
        End Get
    End Property

#End Region
End Class
End Namespace
