' Adds the SWAT Tools command that writes stream water quality data through swq. ArcMap's OnCreate
' call stores the hook in the shared m_pApp. OnClick uses that hook to call init before swq, which
' makes OnCreate a precondition. The shared flags bPnd and bWeat, or bWritesEnabled alone, decide
' when the command can be clicked.
Option Explicit On

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports System.IO
Imports System.Runtime.InteropServices

Namespace SWAT_InputFileGen
''' <summary>
''' The fixed GUID and ProgId register this command with COM and ArcMap, separately from the other
''' commands.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)> <System.Runtime.InteropServices.Guid("4DE4986F-979F-4B0C-A9DF-CE6451D98C19")> <System.Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdSwq")> <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> <Microsoft.VisualBasic.ComClass("4DE4986F-979F-4B0C-A9DF-CE6451D98C19", "BCC710B8-C9B5-4CD8-96CE-66CD0A6E369F", "CBA18B89-0899-4CB9-8EC5-39C8245AE5DD")> Public Class cmdSwq : Implements ESRI.ArcGIS.SystemUI.ICommand


    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Called during COM registration so the command appears in the ArcMap commands category.
    ''' </summary>
    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' Returns 0 because the getter is empty, so no image is supplied; the other empty getters
    ''' yield False or Nothing.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write Stream Water Quality Data (.swq)"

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
            ' Grouped as (bPnd And bWeat) Or bWritesEnabled: bPnd False with bWritesEnabled True
            ' still enables the command.
            If bPnd = True And bWeat = True Or bWritesEnabled = True Then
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
            Return "stream water quality data"

        End Get
    End Property
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        init(m_pApp)
        ' Runs swq after init has received the hook; the message follows with no result checked.
        swq()

        MsgBox("Finished writing SWQ table.", MsgBoxStyle.Information, "ArcSWAT")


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
