' Adds an ArcMap command under SWAT Tools that writes the pond (.pnd) input. COM instantiates the
' class, and the host then calls OnCreate with the application hook and checks Enabled before
' allowing a press. OnClick passes the retained hook to mWriteInputFiles.init, runs
' mWriteInputFiles.pnd, and shows a completion notice. A click depends on OnCreate having already
' stored the hook.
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
''' The first ComClass GUID is the class ID and must equal the Guid value; the others identify the
''' interface and events. Replacing them registers a different COM class.
''' </summary>
<Runtime.InteropServices.Guid("8CC4EDEF-F18D-4269-BC78-981A86017A18")> _
<Runtime.InteropServices.ClassInterface(Runtime.InteropServices.ClassInterfaceType.None)> _
<ComClass("8CC4EDEF-F18D-4269-BC78-981A86017A18", "0927FB7F-461E-4584-ABD4-09C55F1C68AF", "555EEF4F-7DA9-41A8-9437-842C1BCCD502")> _
<Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdPnd")> _
Public Class cmdPnd
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "COM Registration Function(s)"

    ''' <summary>
    ''' Run by COM registration to list the class in the ArcMap commands category.
    ''' </summary>
    <Runtime.InteropServices.ComRegisterFunction()> _
          Public Shared Sub Reg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub


    ''' <summary>
    ''' Reverses Reg when the assembly is unregistered.
    ''' </summary>
    <Runtime.InteropServices.ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub


#End Region

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Zero yields no bitmap handle and so no icon.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            Dim _cmdPnd_Bitmap_Vbtmp As Integer
            _cmdPnd_Bitmap_Vbtmp = 0
            Return _cmdPnd_Bitmap_Vbtmp
        End Get
    End Property

    ''' <summary>
    ''' The getter returns the value assigned to its own name.
    ''' </summary>
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Caption = "Write Pond Data (.pnd)"
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Category = "SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
            Dim _cmdPnd_Checked_Vbtmp As Boolean
            _cmdPnd_Checked_Vbtmp = False
            Return _cmdPnd_Checked_Vbtmp
        End Get
    End Property

    ''' <summary>
    ''' Both sides of And and Or are evaluated. For example, bChm True and bWeat True enable the
    ''' command, bChm False with bWritesEnabled False disables it, and bWritesEnabled True is enough
    ''' on its own.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            If (bChm And bWeat) Or bWritesEnabled Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            Dim _cmdPnd_HelpContextID_Vbtmp As Integer
            _cmdPnd_HelpContextID_Vbtmp = 0
            Return _cmdPnd_HelpContextID_Vbtmp
        End Get
    End Property

    ''' <summary>
    ''' The local is never set, so the getter yields Nothing; Message and Tooltip match.
    ''' </summary>
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            Dim _cmdPnd_HelpFile_Vbtmp As String
            Return _cmdPnd_HelpFile_Vbtmp
        End Get
    End Property

    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            Dim _cmdPnd_Message_Vbtmp As String
            Return _cmdPnd_Message_Vbtmp
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Name = "Pond Data"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' The stored hook reaches init before pnd is called.
        Call mWriteInputFiles.init(m_pApp)
        Call mWriteInputFiles.pnd()
        ' pnd's result is not used, so this message follows every run of pnd that returns without
        ' raising.
        MsgBox("Finished writing PND table.", MsgBoxStyle.Information, "ArcSWAT")
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' m_pApp is declared outside this class, so other code assigning it changes what reaches
        ' init on a click.
        m_pApp = hook
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Dim _cmdPnd_Tooltip_Vbtmp As String
            Return _cmdPnd_Tooltip_Vbtmp
        End Get
    End Property
End Class
End Namespace
