' Adds an ArcMap command in SWAT Tools that writes the management (.mgt) input and reports whether
' it worked. The host creates it through COM, passes the application hook to OnCreate, and polls
' Enabled to set the button state. OnClick sends the saved hook to mWriteInputFiles.init, then
' calls mWriteInputFiles.mgt and picks the message from mgt's returned value. This is the only
' command shown whose completion message depends on the result of the write call.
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
''' Guid matches the first ComClass GUID, the class ID; the second and third are the interface and
''' events IDs. Any change makes COM see a different class.
''' </summary>
<Runtime.InteropServices.Guid("5B8F0EFE-6DF2-455D-87F5-E4B561003ABB")> _
<Runtime.InteropServices.ClassInterface(Runtime.InteropServices.ClassInterfaceType.None)> _
<ComClass("5B8F0EFE-6DF2-455D-87F5-E4B561003ABB", "DF0D6389-5721-4614-97E0-BC5D35DAA275", "97881080-52F6-4B27-BD31-1487A79A7614")> _
<Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdMgt")> _
Public Class cmdMgt
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "COM Registration Function(s)"

    ''' <summary>
    ''' Called at COM registration to add the class to the ArcMap commands category.
    ''' </summary>
    <Runtime.InteropServices.ComRegisterFunction()> _
          Public Shared Sub Reg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub


    ''' <summary>
    ''' Removes the class from that category at unregistration, reversing Reg.
    ''' </summary>
    <Runtime.InteropServices.ComUnregisterFunction()> _
          Public Shared Sub Unreg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub


#End Region


    Public Sub New()
    End Sub

    ''' <summary>
    ''' Zero provides no bitmap handle, so no icon is shown with the command.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            Dim _cmdMgt_Bitmap_Vbtmp As Integer
            _cmdMgt_Bitmap_Vbtmp = 0
            Return _cmdMgt_Bitmap_Vbtmp
        End Get
    End Property

    ''' <summary>
    ''' Assigning to the property name is how this getter returns its text.
    ''' </summary>
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Caption = "Write Management Data (.mgt)"
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Category = "SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
            Dim _cmdMgt_Checked_Vbtmp As Boolean
            _cmdMgt_Checked_Vbtmp = False
            Return _cmdMgt_Checked_Vbtmp
        End Get
    End Property

    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' And and Or evaluate both operands. For example, bWus True with bWeat True enables
            ' the command, bWus False with bWeat True and bWritesEnabled False disables it, and
            ' bWritesEnabled True enables it by itself.
            If (bWus And bWeat) Or bWritesEnabled Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            Dim _cmdMgt_HelpContextID_Vbtmp As Integer
            _cmdMgt_HelpContextID_Vbtmp = 0
            Return _cmdMgt_HelpContextID_Vbtmp
        End Get
    End Property

    ''' <summary>
    ''' The local is never given a value, so Nothing is returned; Message and Tooltip are the same.
    ''' </summary>
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            Dim _cmdMgt_HelpFile_Vbtmp As String
            Return _cmdMgt_HelpFile_Vbtmp
        End Get
    End Property

    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            Dim _cmdMgt_Message_Vbtmp As String
            Return _cmdMgt_Message_Vbtmp
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Name = "Management Data"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' init must run before mgt so that mgt uses the hook stored by OnCreate.
        Call mWriteInputFiles.init(m_pApp)
        ' mgt's returned value chooses the message: True leads to the finished notice and False to
        ' the failure notice. An exception raised inside mgt shows neither.
        If mWriteInputFiles.mgt() Then
            MsgBox("Finished writing MGT table.", MsgBoxStyle.Information, "ArcSWAT")
        Else
            MsgBox("Writing MGT table NOT successful.", MsgBoxStyle.Information, "ArcSWAT")
        End If
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' m_pApp is declared outside this class, so what OnClick passes to init is whatever was
        ' last assigned to it.
        m_pApp = hook
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Dim _cmdMgt_Tooltip_Vbtmp As String
            Return _cmdMgt_Tooltip_Vbtmp
        End Get
    End Property
End Class
End Namespace
