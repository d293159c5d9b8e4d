' Supplies the ArcMap toolbar command that opens the help window. ArcMap calls OnCreate once with
' the application hook, then reads the caption, category and name properties to build its menus,
' and calls OnClick on each press. The help form lives in the shared frmHelpFormCmd variable, so
' OnClick can reuse a window that is already open instead of building a new one on every press.
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Windows.Forms
<ComClass("D17A360A-DB07-4D3B-B5DC-46DAD75B4659", "AAD52F27-03F5-41F2-AC81-7F2AC5195FB5", "353C89D2-D7F1-42DF-B63D-22F711DAC76C"), _
ProgId("SWAT_PM2.cmdHelp")> _
Public Class cmdHelp
    Implements ESRI.ArcGIS.SystemUI.ICommand
    ''' <summary>
    ''' Set by OnCreate; OnClick in this class does not read it.
    ''' </summary>
    Private m_pApp As ESRI.ArcGIS.Framework.IApplication
    'Bitmaps can have a width and height of 16 pixels.
    'They can have up to 256 colors.
    'They have BMP file format.
    'They must be linked as embedded resources with the build action set to "Embedded Resource".
    'The icon is specified in the format: <default namespace>.<bitmap filename>

    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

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
    ''' <summary>
    ''' A Get block with no Return yields the type's default, so Checked is False, HelpContextID is
    ''' 0, and HelpFile, Message and Tooltip are Nothing.
    ''' </summary>
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get

        End Get
    End Property
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            Return True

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
            Return "ArcSWAT Help"
        End Get
    End Property
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick

        ' A new form is built when none exists or when the existing one has noclose False. Only a
        ' form with noclose True is reused, so its state carries over between presses.
        If frmHelpFormCmd Is Nothing Then
            frmHelpFormCmd = New frmHelpMain
        ElseIf frmHelpFormCmd.noclose = False Then
            frmHelpFormCmd = New frmHelpMain

        End If

        ' Show is modeless, so ArcMap stays usable while help is open. BringToFront lifts a reused
        ' window that may sit behind other windows.
        frmHelpFormCmd.BringToFront()
        frmHelpFormCmd.Show()
        ' This call is made on every press, whether the form is new or reused.
        frmHelpFormCmd.ASPDF_WD.setNamedDest("")

    End Sub
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = CType(hook, ESRI.ArcGIS.Framework.IApplication)

    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property
End Class
