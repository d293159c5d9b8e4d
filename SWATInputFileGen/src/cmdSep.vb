' Adds an ArcMap command that calls init with the shared application reference, runs sep, and then
' reports that the SEP table is finished. Availability comes from the shared flags bSwq, bWeat and
' bWritesEnabled. The application reference is kept in the shared m_pApp field set by OnCreate, so
' OnCreate must run before OnClick. The class declares no component-category registration
' functions, so registering the assembly with COM does not by itself place this command in
' ArcMap's command category.
Imports System.Windows.Forms
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.esriSystem
Namespace SWAT_InputFileGen

<System.Runtime.InteropServices.ComVisible(True)> _
<Microsoft.VisualBasic.ComClass("6ccf037e-e5da-4cf3-9494-01908dd6f962", "52049985-8c13-48b9-ad8a-064f229680fb", "4eb7ffbe-873f-43dc-9e8a-4dc7470273d8")> _
<System.Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdSep")> _
Public Class cmdSep
    Implements ESRI.ArcGIS.SystemUI.ICommand


#Region "COM Registration Function(s)"

    Private ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' And binds tighter than Or, so this is (bSwq And bWeat) Or bWritesEnabled. With bSwq
            ' True and bWeat False, the command is enabled only if bWritesEnabled is True.
            If bSwq = True And bWeat = True Or bWritesEnabled = True Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

#End Region

    Public Sub New()
        MyBase.New()

    End Sub


#Region "ICommand Implementation"

    Private ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            Return 0
        End Get
    End Property
    Private ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write Septic Data (.sep)"
        End Get
    End Property
    Private ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "SWAT Tools"
        End Get
    End Property
    Private ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
            Return False
        End Get
    End Property
    Private ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            Return 0
        End Get
    End Property
    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            Return Nothing
        End Get
    End Property
    Private ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            Return Nothing
        End Get
    End Property
    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "Septic Data"
        End Get
    End Property
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' init gets the application reference stored by OnCreate, and sep runs only after init has
        ' returned.
        init(m_pApp)
        sep()
        MsgBox("Finished writing SEP table.", MsgBoxStyle.Information, "ArcSWAT")
    End Sub
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' DirectCast throws if the hook is not an IApplication.
        m_pApp = DirectCast(hook, ESRI.ArcGIS.Framework.IApplication)
    End Sub
    Private ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Return Nothing
        End Get
    End Property

#End Region

End Class

End Namespace
