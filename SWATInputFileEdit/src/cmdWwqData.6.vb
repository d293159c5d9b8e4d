' Adds a Water Quality Data (.WWQ) command that opens the .WWQ editing form modally. Enabled
' returns the shared bSetup flag computed by cmdPointSource.Enabled, and OnCreate does not keep
' the hook. Reg and Unreg add or remove the class in the host's commands category when the
' assembly is registered or unregistered for COM. The menu in mnuEditInputTables does not list
' this command's ProgId.
Imports System
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework

Namespace SWAT_InputFileEdit
<ComClass("931F1FDD-072F-402F-B76C-9767669F6142", "07FCD9EC-FE24-4447-9143-3E761CD251B9", "789C6CAE-FF47-453A-A5E9-60AFB1F5A37A"), _
 ProgId("SWAT_InputFileEdit.cmdWwqData")> _
Public Class cmdWwqData

    Implements ESRI.ArcGIS.SystemUI.ICommand


#Region "WSS MxCommand Category Registration"
''' <summary>
''' Receives the class's registry key from COM registration and hands it to the commands-category
''' helper.
''' </summary>
<ComRegisterFunction()> _
Public Shared Sub Reg(ByVal regKey As String)
    ESRI.ArcGIS.Utility.CATIDs.MxCommands.Register(regKey)
End Sub

<ComUnregisterFunction()> _
Public Shared Sub Unreg(ByVal regKey As String)
    ESRI.ArcGIS.Utility.CATIDs.MxCommands.Unregister(regKey)
End Sub
#End Region

    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Caption = "Water Quality Data (.WWQ)"
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Category = "SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get

        End Get
    End Property

    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Mirrors bSetup without any check of its own, so the result is whatever
            ' cmdPointSource.Enabled last computed.
            If bSetup Then
                Enabled = True
            Else
                Enabled = False
            End If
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
            Name = "Water Quality Data (.WWQ)"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' Each click builds a new form, kept in the shared frmWwqEditForm; ShowDialog blocks until
        ' the form is closed.
        frmWwqEditForm = New frmWwqEdit
        frmWwqEditForm.ShowDialog()
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate

    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property

End Class
End Namespace
