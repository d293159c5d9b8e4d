' Provides the ArcMap command that opens the watershed reports dialog once delineation is marked
' as finished. OnCreate stores the application hook in m_App, which both Enabled and OnClick read,
' so OnCreate must run before either of them. Enabled treats the application caption as the path
' of an Access geodatabase, opens its MasterProgress table and reads the DoneWSDDel flag of the
' first row. It copies the result into the shared bWshdDone flag. OnClick builds a new frmReports,
' gives it the application and shows it modally.
Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.CATIDs
Imports VB = Microsoft.VisualBasic

<System.Runtime.InteropServices.ProgId("SWAT_WD.ComWdReports"), _
Microsoft.VisualBasic.ComClass("58DA1C50-BD59-45BA-8224-EFCC4375CC2E", "8847E947-E0EF-4FEC-8C10-C98FEE04345D", "A48C370F-5878-43EE-89BA-2D784EFFF53C")> _
Public Class ComWdReports
    Implements ESRI.ArcGIS.SystemUI.ICommand

    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' Application hook set in OnCreate; it stays Nothing until then.
    ''' </summary>
    Private m_App As IApplication

    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Caption = "Watershed Reports"
        End Get
    End Property
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Category = "&Watershed Delineator"
        End Get
    End Property
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get

        End Get
    End Property
    ''' <summary>
    ''' ArcMap polls this property repeatedly, so every poll reopens the database and reads the
    ''' progress table, and it also refreshes the shared bWshdDone flag as a side effect.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get


            Dim pFSO As Scripting.FileSystemObject
            pFSO = CreateObject("Scripting.FileSystemObject")

            ' When the caption does not name an existing file, bWshdDone is cleared and the
            ' property exits without an assignment, so it returns the Boolean default of False.
            If pFSO.FileExists(m_App.Caption) = False Then
                bWshdDone = False
                Exit Property
            Else
                Dim pWS As IFeatureWorkspace
                pWS = ws_OpenAccessDatabase(m_App.Caption)

                Dim pTable As ITable
                Dim pCur As ICursor
                Dim pRow As IRow

                ' The search has no filter and asks for no ordering, and only the first row it
                ' returns is read.
                pTable = pWS.OpenTable("MasterProgress")
                pCur = pTable.Search(Nothing, False)
                pRow = pCur.NextRow

                ' A DoneWSDDel value of 1 enables the command and sets bWshdDone to True; any
                ' other value, for example 0, disables the command and clears the flag. Because
                ' Option Strict is Off, the field value is compared late-bound.
                If pRow.Value(pRow.Fields.FindField("DoneWSDDel")) = 1 Then
                    ' A new cursor is opened on every poll, so the cursor is released at once with
                    ' ReleaseComObject instead of being left for garbage collection; the other
                    ' references are simply dropped.
                    If System.Runtime.InteropServices.Marshal.IsComObject(pCur) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pCur)
                    pCur = Nothing
                    pRow = Nothing
                    pTable = Nothing

                    bWshdDone = True

                    pWS = Nothing
                    Enabled = True
                Else
                    If System.Runtime.InteropServices.Marshal.IsComObject(pCur) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pCur)
                    pCur = Nothing
                    pRow = Nothing
                    pTable = Nothing

                    bWshdDone = False

                    pWS = Nothing
                    Enabled = False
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

        End Get
    End Property
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Name = "Reports"
        End Get
    End Property


    ''' <summary>
    ''' Each click builds a new reports form and hands it the application through init. ShowDialog
    ''' then shows the form modally and blocks ArcMap until the user closes it.
    ''' </summary>
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        frmReportForm = New frmReports
        frmReportForm.init(m_App)
        frmReportForm.ShowDialog()

    End Sub

    ''' <summary>
    ''' ArcMap passes its IApplication as the hook; because Option Strict is Off, the Object is cast
    ''' implicitly when it is stored.
    ''' </summary>
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_App = hook
    End Sub
    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property
End Class
