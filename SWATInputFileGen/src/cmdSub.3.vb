' Adds the SWAT Tools command that writes subbasin general data through subb. OnCreate saves the
' ArcMap hook in the shared m_pApp. OnClick passes that hook to init before calling subb, so the
' hook must already be stored. Enablement depends on the shared bWgn and bWeat flags, or on
' bWritesEnabled alone.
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
''' The GUID and ProgId are how COM and ArcMap find this command, and they differ from the other
''' command classes.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)> <Microsoft.VisualBasic.ComClass("E35BAA50-4FCD-447D-A98C-8126313CAFC6", "F7EBD691-9013-4D7B-8F7D-FAA77CD337CB", "6842E66E-784D-447C-A9B7-6D79C50A32BB")> <System.Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdSub")> <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> <System.Runtime.InteropServices.Guid("E35BAA50-4FCD-447D-A98C-8126313CAFC6")> Public Class cmdSub : Implements ESRI.ArcGIS.SystemUI.ICommand


    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Runs when the assembly is registered for COM and lists this class among the ArcMap commands.
    ''' </summary>
    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' Without a Return, Bitmap gives 0, meaning no image; Checked, HelpFile, Message and Tooltip
    ''' return False or Nothing the same way.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write Subbasin General Data (.sub)"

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
            ' Evaluated as (bWgn And bWeat) Or bWritesEnabled, so the command is enabled when both
            ' weather-related flags are True, or when bWritesEnabled is True on its own.
            If bWgn = True And bWeat = True Or bWritesEnabled = True Then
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
            Return "Write Subbasin General Data"

        End Get
    End Property
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        init(m_pApp)
        ' Runs subb after init has received the hook, then reports completion without checking any
        ' result.
        Call subb()
        MsgBox("Finished writing SUB table.", MsgBoxStyle.Information, "ArcSWAT")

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
