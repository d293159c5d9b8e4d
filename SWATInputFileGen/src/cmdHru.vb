' Adds an ArcMap command under SWAT Tools that writes the HRU general (.hru) input. The host
' creates the class through COM, gives it the application hook via OnCreate, consults Enabled for
' whether it may be clicked, and calls OnClick on a press. OnClick first calls
' mWriteInputFiles.init with the kept hook and then mWriteInputFiles.hru, and finishes with a
' message box. OnCreate therefore has to run before a click.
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
''' Guid holds the class ID that ComClass also lists first; the ComClass list goes on to the
''' interface and events IDs. Editing them changes the COM identity of the command.
''' </summary>
<Runtime.InteropServices.Guid("0552B239-A5C4-452E-842A-7A014224B18B")> _
<Runtime.InteropServices.ClassInterface(Runtime.InteropServices.ClassInterfaceType.None)> _
<ComClass("0552B239-A5C4-452E-842A-7A014224B18B", "0518B0C2-5588-4B08-9937-14F873A59F05", "290ECDD2-F52F-4CBA-9952-F7F1FD3CCDF1")> _
<Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdHru")> _
Public Class cmdHru
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "COM Registration Function(s)"

    ''' <summary>
    ''' Executed when the assembly is registered for COM, adding the class to the ArcMap commands
    ''' category.
    ''' </summary>
    <Runtime.InteropServices.ComRegisterFunction()> _
          Public Shared Sub Reg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub


    ''' <summary>
    ''' Takes the class back out of that category when the assembly is unregistered.
    ''' </summary>
    <Runtime.InteropServices.ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub


#End Region

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Zero means the command supplies no bitmap handle.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            Dim _cmdHru_Bitmap_Vbtmp As Integer
            _cmdHru_Bitmap_Vbtmp = 0
            Return _cmdHru_Bitmap_Vbtmp
        End Get
    End Property

    ''' <summary>
    ''' The getter sets its return value by assigning to the property's name.
    ''' </summary>
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Caption = "Write HRU General Data (.hru)"
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Category = "SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
            Dim _cmdHru_Checked_Vbtmp As Boolean
            _cmdHru_Checked_Vbtmp = False
            Return _cmdHru_Checked_Vbtmp
        End Get
    End Property

    ''' <summary>
    ''' Both sides of And and Or are evaluated. For example, bSub True and bWeat True enable the
    ''' command, bSub True with bWeat False and bWritesEnabled False disables it, and bWritesEnabled
    ''' True enables it regardless.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            If (bSub And bWeat) Or bWritesEnabled Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            Dim _cmdHru_HelpContextID_Vbtmp As Integer
            _cmdHru_HelpContextID_Vbtmp = 0
            Return _cmdHru_HelpContextID_Vbtmp
        End Get
    End Property

    ''' <summary>
    ''' The local is never assigned, so Nothing is returned; Message and Tooltip do the same.
    ''' </summary>
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            Dim _cmdHru_HelpFile_Vbtmp As String
            Return _cmdHru_HelpFile_Vbtmp
        End Get
    End Property

    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            Dim _cmdHru_Message_Vbtmp As String
            Return _cmdHru_Message_Vbtmp
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Name = "HRU General Data"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' init runs first, passing the hook from OnCreate, before hru does its writing.
        Call mWriteInputFiles.init(m_pApp)
        Call mWriteInputFiles.hru()
        ' hru's result is not tested, so this message shows after any run of hru that does not
        ' raise.
        MsgBox("Finished writing HRU table.", MsgBoxStyle.Information, "ArcSWAT")
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' The hook lands in m_pApp, which is declared outside this class and can be reassigned
        ' elsewhere.
        m_pApp = hook
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Dim _cmdHru_Tooltip_Vbtmp As String
            Return _cmdHru_Tooltip_Vbtmp
        End Get
    End Property
End Class
End Namespace
