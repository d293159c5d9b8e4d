' Adds the ArcMap command that opens the HRU analysis reports dialog. OnCreate keeps the
' application hook, and OnClick replaces any earlier report form with a new one bound to that hook
' and shows it modally. Enabled turns on the command from the shared land use class count
' lNumberOfLuClasses, which HRUsCom.Enabled fills from the project's MasterProgress table.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile


Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ADF.CATIDs

<ComClass("2EE909E1-27A8-496F-ADB8-2919443EE2E9", "B436676A-4013-4503-8C39-988B73D06A48", "306701D6-E514-450B-BEA5-FC0384C552F3"), _
  ProgId("SWAT_HRUs.ComHruReports")> _
Public Class ComHruReports
    Implements ICommand

    ''' <summary>
    ''' Application hook handed in by the framework through OnCreate; OnClick passes it to the
    ''' report form, so OnCreate has to run before any click.
    ''' </summary>
    Private m_App As ESRI.ArcGIS.Framework.IApplication

    Private Const COMMAND_CAPTION As String = "HRU Analysis Reports"
    ' You can change this constant to give your command your own name


#Region "ICommand implementation"

    'This is called to register your command with the Esri.esriArcMapUICommandsLib.esriArcMapUI command sub-system
    Public Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
        m_App = hook
    End Sub

    'This event handler is called when the command is clicked.
    Public Sub OnClick() Implements ICommand.OnClick

        ' The previous form is disposed before a new one is assigned, so repeated clicks leave at
        ' most one report form held in frmReportForm.
        If frmReportForm IsNot Nothing Then frmReportForm.Dispose()
        frmReportForm = New frmHruReports
        frmReportForm.init(m_App)
        ' ShowDialog is modal, so OnClick returns only after the report form closes.
        frmReportForm.ShowDialog()


    End Sub

    Public ReadOnly Property Enabled() As Boolean Implements ICommand.Enabled
        Get
            ' The count is not read here; it is whatever HRUsCom.Enabled last stored, so it stays
            ' 0 until that command has found NumLuClasses above zero.
            If lNumberOfLuClasses > 0 Then
                Enabled = True
            Else
                Enabled = False
            End If
        End Get
    End Property

    ''' <summary>
    ''' An empty getter returns the type's default: False here, and Nothing or 0 for the other empty
    ''' getters below.
    ''' </summary>
    Public ReadOnly Property Checked() As Boolean Implements ICommand.Checked
        Get

        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ICommand.Name
        Get
            Name = "Reports"
        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ICommand.Caption
        Get
            Caption = COMMAND_CAPTION
        End Get
    End Property

    Public ReadOnly Property Tooltip() As String Implements ICommand.Tooltip
        Get
        End Get
    End Property

    Public ReadOnly Property Message() As String Implements ICommand.Message
        Get

        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ICommand.HelpFile
        Get

        End Get
    End Property

    Public ReadOnly Property HelpContextID() As Integer Implements ICommand.HelpContextID
        Get

        End Get
    End Property

    Public ReadOnly Property Bitmap() As Integer Implements ICommand.Bitmap
        Get

        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ICommand.Category
        Get
            Category = "&SWAT Tools"
        End Get
    End Property

#End Region
End Class
