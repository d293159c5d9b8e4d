' Writes the watershed water quality (.wwq) input table as an ArcMap command, then marks model
' setup as done in the project's MasterProgress table. ArcGIS calls OnCreate first, which stores
' the application hook in m_pApp; OnClick later hands that hook to mWriteInputFiles.init before
' calling wwq. Enabled decides from shared flags whether the button can be clicked. The remaining
' properties supply fixed text for the command bar, and Reg and Unreg add or remove the class from
' the ArcMap command category at COM registration.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.SystemUI
Imports VB = Microsoft.VisualBasic

Namespace SWAT_InputFileGen
<ComClass("D8539C74-613B-412A-ACAA-E021334593DA", "A83D4F7B-52F9-43C7-99E0-9D7888BEF3C2", "2714D2D4-0B41-4378-B4DD-049E3DC39FCF"), _
 Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdWwq")> _
Public Class cmdWwq
  Implements ESRI.ArcGIS.SystemUI.ICommand

  Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' init must run before wwq so the writer has the application hook saved by OnCreate.
        mWriteInputFiles.init(m_pApp)
        mWriteInputFiles.wwq()
        MsgBox("Finished writing WWQ table.", MsgBoxStyle.OkOnly, "ArcSWAT")

        'update MasterProgress table that internal SWAT database inputs have been created
        Dim pFWS As IFeatureWorkspace
        Dim pTable As ITable
        Dim pCursor As ICursor
        Dim pRow As IRow

        ' The progress flag lives in the output geodatabase named by m_wsnOutGDB, opened through
        ' openAccessWorkspace.
        pFWS = openAccessWorkspace(m_wsnOutGDB)
        pTable = pFWS.OpenTable("MasterProgress")
        ' A Nothing filter returns every row, and False asks for a non-recycled cursor, so the row
        ' fetched can be edited and stored on its own.
        pCursor = pTable.Search(Nothing, False)
        Try
        pRow = pCursor.NextRow
        'there should only be 1 record in this 1-record table, so no need to check ID number
        pRow.Value(pTable.FindField("DoneModelSetup")) = 1        '1 indicates TRUE; in Access database this is considered 'yes'
        ' Store writes the changed flag back to the table; without it the edit stays only in
        ' memory.
        pRow.Store()
        Finally
            ' Releasing the cursor here frees its COM reference even when reading or storing the
            ' row throws.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(pCursor)
        End Try

        pRow = Nothing
        pCursor = Nothing
        pTable = Nothing
        pFWS = Nothing
  End Sub

  Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
    ' The hook is kept in m_pApp because OnClick passes it on to the writer.
    m_pApp = hook
  End Sub

  Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
    Get
      Bitmap = 0 'bitmap is set from the command bar
    End Get
  End Property

  Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
    Get
      Caption = "Write Watershed Water Quality Data (.wwq)"
    End Get
  End Property

  Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
    Get
      Category = "SWAT Tools"
    End Get
  End Property

  Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
    Get
      Checked = False
    End Get
  End Property

  Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
    Get
            ' Example: with bBsn True and bWeat False the first pair fails, so the button is
            ' enabled only if bWritesEnabled is True.
            If (bBsn And bWeat) Or bWritesEnabled = True Then
                Enabled = True
            Else
                Enabled = False
            End If
    End Get
  End Property

  Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
    Get
      HelpContextID = 0
    End Get
  End Property

  Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
    Get
      HelpFile = ""
    End Get
  End Property

  Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
    Get
      Message = ""
    End Get
  End Property

  Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
    Get
      Name = "Write Watershed Water Quality Data (.WWQ)"
    End Get
  End Property

  Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
    Get
      Tooltip = ""
    End Get
  End Property

  ' The following 2 functions are added by ArcGIS Developer Kit and are required for registering with ArcGIS Commands 
  <Runtime.InteropServices.ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
    ESRI.ArcGIS.Utility.CATIDs.MxCommands.Register(regKey)
  End Sub
  <Runtime.InteropServices.ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
    ESRI.ArcGIS.Utility.CATIDs.MxCommands.Unregister(regKey)
  End Sub

End Class
End Namespace
