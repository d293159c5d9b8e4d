' Adds the SWAT Tools command that writes soil data. The hook ArcMap passes to OnCreate is kept in
' the shared m_pApp and given to init at the start of each click, before sol runs. The command is
' enabled through shared flags, with bFig as its own flag. Both Caption and Name start with the
' word Write here.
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
''' GUID and ProgId tie this class to its COM registration and ArcMap entry and are not shared with
''' the other commands.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)> <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> <System.Runtime.InteropServices.Guid("08F60852-B55A-4549-AE8C-216B6B82CC6C")> <System.Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdSol")> <Microsoft.VisualBasic.ComClass("08F60852-B55A-4549-AE8C-216B6B82CC6C", "95B7B6CD-3849-4FF4-9840-1BC410079126", "EE3459DE-F1D8-45B1-AF10-5F949D59FC88")> Public Class cmdSol : Implements ESRI.ArcGIS.SystemUI.ICommand


    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Called at COM registration time to add the command to the ArcMap commands category.
    ''' </summary>
    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' No value is returned, so the default 0 applies and the command has no image; the other empty
    ''' getters return False or Nothing.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write Soil Data (.sol)"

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
            ' Read as (bFig And bWeat) Or bWritesEnabled: bFig True and bWeat False leave the
            ' command disabled unless bWritesEnabled is True.
            If bFig = True And bWeat = True Or bWritesEnabled = True Then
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
            Return "Write Soil Data"

        End Get
    End Property
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        init(m_pApp)
        ' sol runs only after init has received the hook, and the message is shown when sol
        ' returns, without checking any result.
        Call sol()
        MsgBox("Finished writing SOL table.", MsgBoxStyle.Information, "ArcSWAT")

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
