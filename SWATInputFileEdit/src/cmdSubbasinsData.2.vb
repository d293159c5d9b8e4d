' Adds the Subbasins Data command, which opens frmEditSubInput modally. Its Enabled state follows
' the shared bSetup flag. OnCreate stores the application hook in the shared m_pApp field, the
' same field that cmdDatabases sets and cmdPointSource reads. That gives cmdPointSource.Enabled an
' application reference even when this command is created on its own. The class also registers
' itself in the ArcMap commands category.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SystemUI
Imports SWAT_InputFileGen.mSwatFunctions
Imports ESRI.ArcGIS.Framework
Imports SWAT_InputFileGen
Imports ESRI.ArcGIS.Geodatabase
Imports System.Windows.Forms

Namespace SWAT_InputFileEdit
<ProgId("SWAT_InputFileEdit.cmdSubbasinsData"), _
 ComClass("E0705A1A-A1D3-4322-989B-0DEA93F40EB6", "F1C288DD-9010-4F95-9EC3-AEFCE542D799", "D4F710E7-03B7-4B4F-B5F0-7ED41F9ACA17")> _
Public Class cmdSubbasinsData
    Implements ICommand
    ''' <summary>
    ''' COM registration entry point; MxCommands.Register adds the class to the ArcMap commands
    ''' category under the given key.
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
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ICommand.Caption
        Get
            Caption = "Subbasins Data"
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

            ' bSetup becomes True when cmdPointSource.Enabled finds DoneModelSetup equal to 1 in
            ' MasterProgress.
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

            Name = "Subbasins Data"
        End Get
    End Property

    Public Sub OnClick() Implements ICommand.OnClick
        ' A fresh form on each click, held in the shared frmEditSubInputForm field and shown
        ' modally.
        frmEditSubInputForm = New frmEditSubInput
        frmEditSubInputForm.ShowDialog()
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
        ' CType throws InvalidCastException if the hook is not an IApplication; the stored
        ' reference overwrites any earlier m_pApp value.
        m_pApp = CType(hook, IApplication)
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ICommand.Tooltip
        Get
            Return Nothing
        End Get
    End Property

#End Region
End Class
End Namespace
