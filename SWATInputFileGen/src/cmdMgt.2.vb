' Adds the SWAT Tools command that writes management data. OnCreate keeps the ArcMap hook in the
' shared m_pApp, and OnClick hands it to init before calling mgt, so the hook must already be set
' when the user clicks. The command is enabled from shared flags only. The result reported to the
' user comes from mgt's Boolean return value.
Option Explicit On

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Runtime.InteropServices

Namespace SWAT_InputFileGen
''' <summary>
''' The GUID and ProgId identify this command to COM and ArcMap and differ from those of the other
''' command classes.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)> <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> <System.Runtime.InteropServices.Guid("5B8F0EFE-6DF2-455D-87F5-E4B561003ABB")> <System.Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdMgt")> <Microsoft.VisualBasic.ComClass("5B8F0EFE-6DF2-455D-87F5-E4B561003ABB", "DF0D6389-5721-4614-97E0-BC5D35DAA275", "97881080-52F6-4B27-BD31-1487A79A7614")> Public Class cmdMgt : Implements ESRI.ArcGIS.SystemUI.ICommand



    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Runs during COM registration and adds the command to the ArcMap commands category; Unreg
    ''' removes it again when the assembly is unregistered.
    ''' </summary>
    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' Empty getters return defaults: 0 here, and False or Nothing for Checked, HelpFile, Message
    ''' and Tooltip.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write Management Data (.mgt)"

        End Get
    End Property
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "SWAT Tools"

        End Get
    End Property
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get

        End Get
    End Property
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Evaluated as (bWus And bWeat) Or bWritesEnabled: bWus True with bWeat False gives
            ' False unless bWritesEnabled is True.
            If bWus = True And bWeat = True Or bWritesEnabled = True Then
                Return True
            Else
                Return False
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
            Return "Management Data"

        End Get
    End Property
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        init(m_pApp)
        ' The message here depends on the Boolean returned by mgt, so a False result tells the
        ' user that writing did not succeed.
        If mgt() = True Then
            MsgBox("Finished writing MGT table.", MsgBoxStyle.Information, "ArcSWAT")
        Else
            MsgBox("Writing MGT table NOT successful.", MsgBoxStyle.Information, "ArcSWAT")
        End If

    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = hook
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property
End Class
End Namespace
