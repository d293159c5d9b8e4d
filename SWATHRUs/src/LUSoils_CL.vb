' Defines a second land use and soil command whose Enabled logic matches LUSoils. It ensures a
' SwatAppPath setting exists, reads the first MasterProgress row of the Access database named by
' the ArcMap caption, fills the shared project path variables, and enables itself only when
' DoneWSDDel is 1. Unlike LUSoils, it releases the search cursor through the COM marshaller before
' returning, and its caption and name come from the shared COMMAND_CAPTION field. OnClick opens
' the same frmLULS dialog with m_pApp.
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports System.Reflection
Imports ESRI.ArcGIS.Framework

<ComClass("958967B7-AA25-4922-A0AA-40BBD4FF98D1", "B8B1CCA9-F259-4774-A8D2-4C58397C403C", "91A195A5-4ED0-4B5D-A454-1FB0C1F64A3C")> _
<System.Runtime.InteropServices.ProgId("SWAT_HRUs.LUSoils_CL")> _
Partial Public Class LUSoils_CL
    Implements ICommand

    ''' <summary>
    ''' The field is shared and read-only, so Caption and Name return one fixed text for every
    ''' instance.
    ''' </summary>
    Public Shared ReadOnly COMMAND_CAPTION As String = "Define Land Use and Soil data"

    Public Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property Bitmap() As Integer Implements ICommand.Bitmap
        Get
        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ICommand.Caption
        Get
            Caption = COMMAND_CAPTION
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
            Dim aProgressCur As ICursor
            Dim fso As Scripting.FileSystemObject
            Dim pFWs As IFeatureWorkspace
            Dim tabLstProg As ITable
            Dim rowProgress As IRow
            Dim wsnCurProject As String
            Dim wsnRasGDB As String
            Dim wsnSwatGDB As String

            ' A missing setting defaults to the directory of this assembly plus a backslash, then
            ' the registry value is reread so strSWATAppPath matches what is stored.
            If System.Windows.Forms.Application.UserAppDataRegistry.GetValue("SwatAppPath") Is Nothing Then
                Dim executingAssem As Assembly = Assembly.GetExecutingAssembly()
                Dim path2 As String = executingAssem.Location
                strSWATAppPath = System.IO.Path.GetDirectoryName(path2) & "\"
                System.Windows.Forms.Application.UserAppDataRegistry.SetValue("SwatAppPath", strSWATAppPath)
            End If
            strSWATAppPath = System.Windows.Forms.Application.UserAppDataRegistry.GetValue("SwatAppPath").ToString

            fso = CreateObject("Scripting.FileSystemObject")
            m_wsnOutGDB = m_pApp.Caption
            ' If the caption names no existing file, bWsdDel is cleared and the getter ends
            ' without a Return, which yields False.
            If Not fso.FileExists(m_wsnOutGDB) Then
                bWsdDel = False
            Else
                m_wsnProject = FileDir(m_wsnOutGDB)
                wsnCurProject = FileName(m_wsnOutGDB, False)
                pFWs = openAccessWorkspace(m_wsnOutGDB)
                tabLstProg = pFWs.OpenTable("MasterProgress")
                aProgressCur = tabLstProg.Search(Nothing, False)
                rowProgress = aProgressCur.NextRow
                wsnRasGDB = CStr(rowProgress.Value(rowProgress.Fields.FindField("RasterGDB")))
                ' The raster database path is the project folder joined with the stored RasterGDB
                ' name, while the SWAT database value is taken exactly as stored.
                m_wsnRasGDB = m_wsnProject & "\" & wsnRasGDB
                wsnSwatGDB = CStr(rowProgress.Value(rowProgress.Fields.FindField("SwatGDB")))
                m_wsnSwatGDB = wsnSwatGDB
                m_wsnGrid = m_wsnProject & "\Watershed\Grid"
                m_wsnText = m_wsnProject & "\Watershed\text"
                m_wsnTextInOut = m_wsnProject & "\Scenarios\Default\TxtInOut"

                ' A DoneWSDDel equal to 1 counts as watershed delineation done, and bWsdDel
                ' mirrors the result on both branches.
                If rowProgress.Value(rowProgress.Fields.FindField("DoneWSDDel")) = 1 Then
                    ' ReleaseComObject drops the runtime wrapper's hold on the cursor at once
                    ' instead of waiting for garbage collection, so the underlying cursor is freed
                    ' as soon as the flag has been read.
                    If System.Runtime.InteropServices.Marshal.IsComObject(aProgressCur) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(aProgressCur)
                    aProgressCur = Nothing
                    rowProgress = Nothing
                    tabLstProg = Nothing
                    pFWs = Nothing
                    bWsdDel = True
                    Return True
                End If
                ' The path for any value other than 1 releases the cursor the same way before
                ' reporting the command as disabled.
                If System.Runtime.InteropServices.Marshal.IsComObject(aProgressCur) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(aProgressCur)
                aProgressCur = Nothing
                rowProgress = Nothing
                tabLstProg = Nothing
                pFWs = Nothing
                bWsdDel = False
                Return False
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
            Message = "Define Land Use and Soil data"
        End Get
    End Property
    Public ReadOnly Property Name() As String Implements ICommand.Name
        Get
            Name = COMMAND_CAPTION
        End Get
    End Property
    Public Overloads Sub OnClick() Implements ICommand.OnClick
        frmLuSoils = New frmLULS
        frmLuSoils.init(m_pApp)
        frmLuSoils.ShowDialog()
    End Sub
    ''' <summary>
    ''' OnCreate ignores the hook, so m_pApp must already hold the application when Enabled or
    ''' OnClick runs.
    ''' </summary>
    Public Overloads Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate

    End Sub
    Public ReadOnly Property Tooltip() As String Implements ICommand.Tooltip
        Get
            Tooltip = "Define Land Use and Soil data"
        End Get
    End Property
End Class
