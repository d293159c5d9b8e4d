' ArcMap command that opens the Land Use Update (.LUP) editor. The host polls Enabled, which is
' true only while the shared bSetup flag is set. OnClick stores a new frmLupEdit in the module
' field before showing it modally, and Caption and Name return the same text.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports System.Runtime.InteropServices


Namespace SWAT_InputFileEdit
''' <summary>
''' Lower-case GUIDs fix this command's COM class, interface and event IDs; editing them changes its
''' registry identity.
''' </summary>
<ComClass("f0ba946c-c7f7-4247-abe5-efba0227740a", "5ab16eac-996e-4a0e-9485-7f22f04310f1", "6f42e1a8-69f7-472e-845b-5f79e63d4108"), _
ProgId("SWAT_InputFileEdit.cmdLupData")> _
Public Class cmdLupData
    Implements ESRI.ArcGIS.SystemUI.ICommand

    Public Sub New()
    End Sub

    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Land Use Update (.LUP)"
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "SWAT Tools"
        End Get
    End Property

    ''' <summary>
    ''' With no body, Checked is always False and the command never shows as pressed.
    ''' </summary>
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property

    ''' <summary>
    ''' Stays greyed out until bSetup is set True.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            If bSetup = True Then
                Return True
            End If

            Return False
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
            Return "Land Use Update (.LUP)"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        frmLupEditForm = New frmLupEdit
        frmLupEditForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' The hook is not kept here; the shared m_pApp is set by cmdDatabases instead.
    ''' </summary>
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate

    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property
End Class
End Namespace
