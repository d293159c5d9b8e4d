' Adds a Subbasins Data command that opens the subbasin input editor modally. Like cmdDatabases,
' its OnCreate stores the host application in the shared m_pApp, which cmdPointSource.Enabled
' reads to find the project database. Its own Enabled, however, only returns the shared bSetup
' flag. Reg and Unreg add or remove the class in the host's commands category during COM
' registration and unregistration.
Imports System
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports System.Windows.Forms

Namespace SWAT_InputFileEdit
<ComClass("E0705A1A-A1D3-4322-989B-0DEA93F40EB6", "F1C288DD-9010-4F95-9EC3-AEFCE542D799", "D4F710E7-03B7-4B4F-B5F0-7ED41F9ACA17"), _
 ProgId("SWAT_InputFileEdit.cmdSubbasinsData")> _
Public Class cmdSubbasinsData

    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "WSS MxCommand Category Registration"
''' <summary>
''' The registry key passed in identifies this class, and the helper records it under the host's
''' commands category.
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
            Caption = "Subbasins Data"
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
            ' Reads only bSetup, so the command stays disabled until DoneModelSetup has been found
            ' equal to 1.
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
            Name = "Subbasins Data"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' The form is rebuilt on each click and kept in the shared frmEditSubInputForm while
        ' ShowDialog blocks.
        frmEditSubInputForm = New frmEditSubInput
        frmEditSubInputForm.ShowDialog()
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' Overwrites whatever an earlier OnCreate stored in m_pApp, such as the value set by
        ' cmdDatabases; cmdPointSource.Enabled depends on this shared value being set.
        m_pApp = hook
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property


End Class
End Namespace
