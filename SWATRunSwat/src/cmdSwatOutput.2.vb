Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework

Namespace SWAT_RunSwat
''' <summary>
''' Provides a COM-registered ArcGIS command that opens a modal form for reading SWAT output. ArcGIS
''' calls OnCreate with the application hook, which is stored in the shared m_pApp, and each click
''' then shows a new frmSwatOutput. The Guid attribute and the first ComClass GUID carry the same
''' class ID, and the menu finds the command by its ProgId, so changing any of these requires
''' registering the add-in again. Getters with empty bodies return the type defaults: 0, Nothing or
''' False.
''' </summary>
<Guid("97CE444E-BADA-45E2-BA50-63946D515312"), ClassInterface(ClassInterfaceType.None), ComClass("97CE444E-BADA-45E2-BA50-63946D515312", "E3428D4D-F520-4E5C-9F58-F829DE42D705", "46D905ED-E719-44B6-AB51-5B14DFDCB990"), ProgId("SWAT_RunSWAT.cmdSwatOutput")> Public Class cmdSwatOutput
    Implements ICommand

    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    ''' <summary>
    ''' Caption and Name return the same text, and Category files the command with the other SWAT
    ''' Tools commands.
    ''' </summary>
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Caption = "Read SWAT Output"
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
    ''' <summary>
    ''' Both branches set True, so the command stays enabled whether or not bSwatRun has been set.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            If bSwatRun = True Then
                Enabled = True
            Else
                Enabled = True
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
            Name = "Read SWAT Output"
        End Get
    End Property
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' A fresh form is shown modally on each click and kept in the shared frmSwatOutputForm.
        frmSwatOutputForm = New frmSwatOutput
        frmSwatOutputForm.ShowDialog()
    End Sub
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' The hook is stored in the shared m_pApp used by cmdRunSwat.Enabled.
        m_pApp = hook
    End Sub
    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property
End Class
End Namespace
