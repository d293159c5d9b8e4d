' Adds a command to the SWAT Tools category that opens the frmBsnEdit dialog, captioned General
' Data (.BSN). At registration the class places itself in the ArcMap commands category. Enabled
' follows the shared bSetup flag, which cmdPointSource.Enabled recomputes from the project
' database. Each click builds a fresh form and shows it modally.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SystemUI
Imports SWAT_InputFileGen.mSwatFunctions

Namespace SWAT_InputFileEdit
<ProgId("SWAT_InputFileEdit.cmdBsnData"), _
 ComClass("30440172-FD29-4814-B3D9-66B2DCE26327", "34139CFC-9AC4-41E7-9D62-8833A52E732D", "ADB44695-919B-4579-B45D-8722C193191B")> _
Public Class cmdBsnData
    Implements ICommand
    ''' <summary>
    ''' Called during COM registration with the class's registry key; MxCommands.Register files the
    ''' class under the ArcMap commands component category so it can be placed on a menu or toolbar.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Overloads Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' Mirrors Reg at unregistration by removing that category entry.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Overloads Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

#Region "ICommand Members"

    Public ReadOnly Property Bitmap() As Integer Implements ICommand.Bitmap
        Get
            ' Nothing converts to 0 for an Integer, so no bitmap is supplied.
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ICommand.Caption
        Get
            Caption = "General Data (.BSN)"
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
            ' While bSetup is False the command is greyed out.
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
            Name = "General Data (.BSN)"
        End Get
    End Property

    Public Sub OnClick() Implements ICommand.OnClick
        ' A new form is created on each click and kept in the shared frmBsnEditForm field;
        ' ShowDialog blocks until the user closes it.
        frmBsnEditForm = New frmBsnEdit
        frmBsnEditForm.ShowDialog()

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
