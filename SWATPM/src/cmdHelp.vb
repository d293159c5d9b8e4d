' Provides the always-enabled ArcSWAT Help command for ArcGIS. OnCreate keeps the application
' hook. Each OnClick either reuses or replaces the help form held in the shared frmHelpFormCmd,
' then raises and shows it.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework


Namespace SWAT_PM
<ComClass("D17A360A-DB07-4D3B-B5DC-46DAD75B4659", "AAD52F27-03F5-41F2-AC81-7F2AC5195FB5", "353C89D2-D7F1-42DF-B63D-22F711DAC76C")> <System.Runtime.InteropServices.ProgId("SWAT_PM.cmdHelp")> _
Public Class cmdHelp
    Implements ESRI.ArcGIS.SystemUI.ICommand

    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap

        Get

            Return 0

        End Get

    End Property

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption

        Get

            Return "ArcSWAT Help ..."

        End Get

    End Property

    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category

        Get

            Return "SWAT Project Manager"

        End Get

    End Property

    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked

        Get

            Return False

        End Get

    End Property

    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled

        Get

            Return True

        End Get

    End Property

    ''' <summary>
    ''' The getter has no Return, so Visual Basic yields the type default: 0 here, and Nothing for
    ''' HelpFile, Message and Tooltip below.
    ''' </summary>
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

            Return "ArcSWAT Help"

        End Get

    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick

        ' A new frmHelpMain is built when none exists or when the current one has noclose False;
        ' only a form whose noclose is True is kept and reused.
        If frmHelpFormCmd Is Nothing Then

            frmHelpFormCmd = New frmHelpMain

        ElseIf Not frmHelpFormCmd.noclose Then

            frmHelpFormCmd = New frmHelpMain

        End If

        ' Both branches reach here, so a reused form is brought forward and shown instead of a
        ' second copy being opened.
        frmHelpFormCmd.BringToFront()
        frmHelpFormCmd.Show()

        ' This runs on every click after Show, so new and reused forms alike get this setNamedDest
        ' call.
        frmHelpFormCmd.ASPDF_WD.setNamedDest("")

    End Sub
    Dim m_pApp As ESRI.ArcGIS.Framework.IApplication
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate

        ' With Option Strict Off the Object hook is converted at run time; a hook that does not
        ' implement IApplication fails with a cast error here.
        m_pApp = hook

    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip

        Get

        End Get

    End Property
End Class
End Namespace
