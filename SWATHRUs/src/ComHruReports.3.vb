' Exposes the HRU analysis reports as an ArcMap command that opens a modal frmHruReports dialog.
' The framework calls OnCreate first, which keeps the hook in m_App. OnClick later hands that same
' object to the form's init before ShowDialog. Whether the command is available is not worked out
' here; it is read from lNumberOfLUClasses, a count that HRUsCom.Enabled refreshes from the
' MasterProgress table.
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports System
Imports ESRI.ArcGIS.Framework

<ComClass("2EE909E1-27A8-496F-ADB8-2919443EE2E9", "B436676A-4013-4503-8C39-988B73D06A48", "306701D6-E514-450B-BEA5-FC0384C552F3")> _
<System.Runtime.InteropServices.ProgId("SWAT_HRUs.ComHruReports")> _
Partial Public Class ComHruReports
    Implements ICommand

    Public Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property Bitmap() As Integer Implements ICommand.Bitmap
        Get

        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ICommand.Caption
        Get
            Caption = "HRU Analysis Reports"
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ICommand.Category
        Get
            Category = "&SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ICommand.Checked
        Get

        End Get
    End Property

    Public ReadOnly Property Enabled() As Boolean Implements ICommand.Enabled
        Get
            ' Enabled only reflects the last stored land use class count, so a value of zero or
            ' less keeps the reports command greyed out.
            If lNumberOfLUClasses > 0 Then
                Enabled = True
            Else
                Enabled = False
            End If
        End Get
    End Property

    Public ReadOnly Property HelpContextID() As Integer Implements ICommand.HelpContextID
        Get

        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ICommand.HelpFile
        Get

        End Get
    End Property

    Public ReadOnly Property Message() As String Implements ICommand.Message
        Get

        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ICommand.Name
        Get
            Name = "Reports"
        End Get
    End Property

    Public Overloads Sub OnClick() Implements ICommand.OnClick
        ' A fresh form is built on each click, so no dialog state carries over between runs; init
        ' receives m_App before ShowDialog blocks until the dialog closes.
        frmReportForm = New frmHruReports
        frmReportForm.init(m_App)

        frmReportForm.ShowDialog()
    End Sub

    Public Overloads Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
        m_App = hook
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ICommand.Tooltip
        Get

        End Get
    End Property
End Class
