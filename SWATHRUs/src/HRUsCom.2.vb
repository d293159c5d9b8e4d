' Provides the Define HRUs command of the SWAT tools and decides from the current project's
' progress table whether it can run. Enabled treats the ArcMap caption as the path of an Access
' geodatabase, opens its MasterProgress table and copies NumLuClasses into lNumberOfLUClasses, the
' same count ComHruReports.Enabled checks. As a side effect it also sets m_wsnOutGDB and
' m_wsnProject. OnClick shows a new frmHRUs dialog bound to m_pApp, which this class never
' assigns, since OnCreate ignores its hook.
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Utility.CATIDs
Imports System.Runtime.InteropServices
Imports System
Imports ESRI.ArcGIS.Framework

<ComClass("F0E56F8D-E027-4A2F-A795-C4AFE848EA01", "869C840A-AF54-4DB2-9079-C861FE1FB7CB", "CA429E69-7A35-40FF-8434-B892664901A7")> _
<System.Runtime.InteropServices.ProgId("SWAT_HRUs.HRUsCom")> _
Partial Public Class HRUsCom
    Implements ICommand

#Region "ESRI Component Category Registration"
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ' Adding the CLSID to ArcMap's command category lets the LuLcMenu entry with the ProgId
        ' SWAT_HRUs.HRUsCom resolve to this class.
        MxCommands.Register(regKey)
    End Sub
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

    Public Sub New()
        MyBase.New()

    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate

    End Sub

    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return COMMAND_CAPTION
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "&SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked

        Get

        End Get
    End Property

    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            Dim aProgressCur As ICursor
            Dim fso As Scripting.FileSystemObject
            Dim pFWs As IFeatureWorkspace
            Dim tabLstProg As ITable
            Dim rowProgress As IRow
            Dim wsnCurProject As String

            fso = CreateObject("Scripting.FileSystemObject")
            ' The window caption must be the full path of the project database file; when no such
            ' file exists, bWsdDel is cleared and the getter ends without a Return, which yields
            ' False, the Boolean default.
            m_wsnOutGDB = m_pApp.Caption
            If Not fso.FileExists(m_wsnOutGDB) Then
                bWsdDel = False
            Else
                m_wsnProject = FileDir(m_wsnOutGDB)
                wsnCurProject = FileName(m_wsnOutGDB, False)
                pFWs = openAccessWorkspace(m_wsnOutGDB)
                ' Only the first row of MasterProgress is read, so the table must hold at least
                ' one row and a NumLuClasses field.
                tabLstProg = pFWs.OpenTable("MasterProgress")
                aProgressCur = tabLstProg.Search(Nothing, False)
                rowProgress = aProgressCur.NextRow
                ' ArcMap polls Enabled often, so this keeps lNumberOfLUClasses current, and the
                ' reports command follows the same value; for example, NumLuClasses 0 disables
                ' both Define HRUs and the reports, while 5 enables both.
                lNumberOfLUClasses = CInt(rowProgress.Value(rowProgress.Fields.FindField("NumLuClasses")))
                aProgressCur = Nothing
                rowProgress = Nothing
                tabLstProg = Nothing
                pFWs = Nothing
                If lNumberOfLUClasses > 0 Then
                    Return True
                Else
                    Return False
                End If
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
            Return "Define HRUs"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "Define HRUs"
        End Get
    End Property

    Public Overloads Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        frmHRUsForm = New frmHRUs
        frmHRUsForm.init(m_pApp)
        frmHRUsForm.ShowDialog()
    End Sub


    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Return "Define HRUs"
        End Get
    End Property
End Class
