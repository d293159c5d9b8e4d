' Adds an ArcMap command under SWAT Tools that writes the soil (.sol) input. Once COM has created
' it, the host passes in the application hook through OnCreate and reads Enabled to decide whether
' the button responds. OnClick calls mWriteInputFiles.init with the saved hook, then
' mWriteInputFiles.sol, and finally shows a completion message. OnCreate must therefore precede
' any click.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesOleDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry

Namespace SWAT_InputFileGen
''' <summary>
''' Guid has to match the class ID that ComClass lists first; the remaining two are the interface
''' and events IDs. Changing them makes COM register a different class.
''' </summary>
<Runtime.InteropServices.Guid("08F60852-B55A-4549-AE8C-216B6B82CC6C")> _
<Runtime.InteropServices.ClassInterface(Runtime.InteropServices.ClassInterfaceType.None)> _
<ComClass("08F60852-B55A-4549-AE8C-216B6B82CC6C", "95B7B6CD-3849-4FF4-9840-1BC410079126", "EE3459DE-F1D8-45B1-AF10-5F949D59FC88")> _
<Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdSol")> _
Public Class cmdSol
    Implements ESRI.ArcGIS.SystemUI.ICommand


#Region "COM Registration Function(s)"

    ''' <summary>
    ''' Runs during COM registration to add the class to the ArcMap commands category.
    ''' </summary>
    <Runtime.InteropServices.ComRegisterFunction()> _
          Public Shared Sub Reg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub


    ''' <summary>
    ''' Reverses Reg on unregistration by removing the category entry.
    ''' </summary>
    <Runtime.InteropServices.ComUnregisterFunction()> _
          Public Shared Sub Unreg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub


#End Region


    Public Sub New()
    End Sub

    ''' <summary>
    ''' A zero handle leaves the command without an icon.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            Dim _cmdSol_Bitmap_Vbtmp As Integer
            _cmdSol_Bitmap_Vbtmp = 0
            Return _cmdSol_Bitmap_Vbtmp
        End Get
    End Property

    ''' <summary>
    ''' The getter returns what is assigned to its own name.
    ''' </summary>
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Caption = "Write Soil Data (.sol)"
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Category = "SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
            Dim _cmdSol_Checked_Vbtmp As Boolean
            _cmdSol_Checked_Vbtmp = False
            Return _cmdSol_Checked_Vbtmp
        End Get
    End Property

    ''' <summary>
    ''' Both operands of And and Or are evaluated. For example, bFig True and bWeat True enable the
    ''' command, bFig False with bWeat True and bWritesEnabled False disables it, and bWritesEnabled
    ''' True enables it regardless of the others.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            If (bFig And bWeat) Or bWritesEnabled Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            Dim _cmdSol_HelpContextID_Vbtmp As Integer
            _cmdSol_HelpContextID_Vbtmp = 0
            Return _cmdSol_HelpContextID_Vbtmp
        End Get
    End Property

    ''' <summary>
    ''' The local is never assigned, so Nothing is returned; Message and Tooltip do the same.
    ''' </summary>
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            Dim _cmdSol_HelpFile_Vbtmp As String
            Return _cmdSol_HelpFile_Vbtmp
        End Get
    End Property

    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            Dim _cmdSol_Message_Vbtmp As String
            Return _cmdSol_Message_Vbtmp
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Name = "Write Soil Data"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' init receives the OnCreate hook before sol runs.
        Call mWriteInputFiles.init(m_pApp)
        Call mWriteInputFiles.sol()
        ' The message does not depend on sol's outcome and shows whenever sol returns without
        ' raising.
        MsgBox("Finished writing SOL table.", MsgBoxStyle.Information, "ArcSWAT")
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' m_pApp is declared outside this class, so whatever was last written to it is what
        ' reaches init.
        m_pApp = hook
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Dim _cmdSol_Tooltip_Vbtmp As String
            Return _cmdSol_Tooltip_Vbtmp
        End Get
    End Property
End Class
End Namespace
