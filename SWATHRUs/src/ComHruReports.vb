' Provides the menu command that opens the HRU analysis reports dialog. The host calls OnCreate
' first, which keeps the application reference that OnClick later hands to the form. Enabled
' depends on the shared land use class count, so the command stays greyed out until that count is
' above zero. HRUsCom.Enabled sets the count from the MasterProgress table.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework

<Guid("2EE909E1-27A8-496F-ADB8-2919443EE2E9"), _
    ComClass("2EE909E1-27A8-496F-ADB8-2919443EE2E9", _
            "B436676A-4013-4503-8C39-988B73D06A48", _
            "306701D6-E514-450B-BEA5-FC0384C552F3"), _
    ClassInterface(ClassInterfaceType.None), _
    ProgId("SWAT_HRUs.ComHruReports")> _
Public Class ComHruReports
    Implements ESRI.ArcGIS.SystemUI.ICommand
    ''' <summary>
    ''' Holds the application passed to OnCreate; this command keeps its own reference instead of
    ''' the shared one set by Extension.Startup.
    ''' </summary>
    Dim m_App As IApplication

    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Caption = "HRU Analysis Reports"
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Category = "&SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' lNumberOfLUClasses is shared and no database is opened here, so the result reflects
            ' the last refresh; for example a count of 0 keeps the command disabled.
            If lNumberOfLUClasses > 0 Then Return True
            Return False
        End Get
    End Property

    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Name = "Reports"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        '
        'Create new HRU Reports form and split out analysis tables
        '
        If frmReportForm IsNot Nothing Then frmReportForm.Dispose()
        frmReportForm = New frmHruReports()
        frmReportForm.init(m_App)
        ' Modal, so OnClick does not return until the user closes the reports form.
        frmReportForm.ShowDialog()
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_App = hook
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Return Nothing
        End Get
    End Property


End Class
