' Adds the Reservoirs command to the SWAT Tools category; a click opens the frmSelRes selection
' dialog modally. The class registers and unregisters itself in the ArcMap commands category.
' Enabled follows the shared bSetup flag, which cmdPointSource.Enabled recomputes from the project
' database, so the command stays greyed out until setup is recorded there.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SystemUI
Imports SWAT_InputFileGen.mSwatFunctions

Namespace SWAT_InputFileEdit
<ProgId("SWAT_InputFileEdit.cmdReservoirs"), _
 ComClass("BAEC1410-5DFA-4C85-BF02-9E83B8439BD5", "156511EA-6391-4397-9222-43416302B2FD", "CED12A97-4C98-416B-8D75-CAF66073BAEB")> _
Public Class cmdReservoirs
    Implements ICommand
    ''' <summary>
    ''' Called with the class's registry key during COM registration; MxCommands.Register lists the
    ''' class as an ArcMap command.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Overloads Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' Reverses Reg when the assembly is unregistered.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Overloads Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

#Region "ICommand Members"

    Public ReadOnly Property Bitmap() As Integer Implements ICommand.Bitmap
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ICommand.Caption
        Get
            Caption = "Reservoirs"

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
            ' False greys out the command; True makes it clickable.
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
            Name = "Reservoirs"
        End Get
    End Property

    Public Sub OnClick() Implements ICommand.OnClick
        ' A new dialog instance per click, stored in the shared frmSelResForm field; ShowDialog
        ' blocks until the user closes it.
        frmSelResForm = New frmSelRes
        frmSelResForm.ShowDialog()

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
