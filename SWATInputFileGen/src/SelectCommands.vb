' Defines nine ArcMap toolbar commands in the SWAT Tools category. Each is exposed to COM and
' writes one kind of model input table when clicked. Every class follows the same cycle: ArcMap
' calls OnCreate with the application hook, which is kept in the outer variable m_pApp; later,
' OnClick passes that hook to Init, runs its writer routine and reports with a message box.
' Enabled is recomputed from outer Boolean flags, so which commands can be clicked depends on
' state held outside these classes, and bWritesEnabled turns every one of them on at once. Every
' class except cmdOps also registers itself in the ArcMap command category through MxCommands.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SystemUI
Imports System.IO

#Region "Command ops"
Namespace SWAT_InputFileGen
''' <summary>
''' ComClass takes the class, interface and event GUIDs in that order, and COM clients find the
''' command by them, so changing them changes its COM identity. This class has no
''' ComRegisterFunction, so registering the assembly does not place it in the ArcMap command
''' category through MxCommands the way the other classes are placed.
''' </summary>
<ComClass("3864f80f-4fdd-4c3e-acec-f9bd6f2d97ad", "597f89e5-12db-4fa0-a436-3ac1fceff6f2", "2c27d2ac-0d7d-48d3-8ce5-b38bd943adbf"), _
 ProgId("SWAT_InputFileGen.cmdOps")> Public Class cmdOps
    Implements ESRI.ArcGIS.SystemUI.ICommand

    ''' <summary>
    ''' COM needs a public parameterless constructor to create the command. Nothing else is prepared
    ''' here because the application hook only arrives later through OnCreate.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The getter assigns nothing, so the property returns 0 and no bitmap is supplied.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property
    ''' <summary>
    ''' Assigning to the property name sets the return value; this is the text shown on the button
    ''' or menu item.
    ''' </summary>
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Caption = "Write Operations Data (.ops)"
        End Get
    End Property
    ''' <summary>
    ''' All nine commands return the same category string, which groups them together when ArcMap
    ''' lists available commands.
    ''' </summary>
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Category = "SWAT Tools"
        End Get
    End Property
    ''' <summary>
    ''' Never assigned, so it returns False and the command never appears checked.
    ''' </summary>
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property
    ''' <summary>
    ''' Enabled starts as False and is set to True only inside the If, so every other flag
    ''' combination leaves the command greyed out.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' And binds tighter than Or, so this is (bSep And bWeat) Or bWritesEnabled. With bSep
            ' False, bWeat True and bWritesEnabled False the result is False; bWritesEnabled True
            ' on its own gives True.
            If bSep And bWeat Or bWritesEnabled Then
                Enabled = True
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns 0, so no help topic is linked.
    ''' </summary>
    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
        End Get
    End Property
    ''' <summary>
    ''' Returns Nothing, so no help file is associated with the command.
    ''' </summary>
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
        End Get
    End Property
    ''' <summary>
    ''' Returns Nothing, so no status-bar message is supplied.
    ''' </summary>
    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
        End Get
    End Property
    ''' <summary>
    ''' Name is the command's identifier, separate from the caption shown to the user. Each of the
    ''' nine classes uses a different string.
    ''' </summary>
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Name = "Operations Data"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' Init runs first and receives the hook stored by OnCreate; only after that does the
        ' writer run, so the writer never starts before Init has been given the application.
        Init(m_pApp)
        ops()
        ' Shown whenever ops returns normally. If ops throws, the exception leaves OnClick before
        ' this message is reached.
        MsgBox("Finished writing OPS table.", MsgBoxStyle.Information, "ArcSWAT")
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' m_pApp is not declared in this class, so every command writes to the same outer
        ' variable, and the hook stored last is what any OnClick passes to Init. Option Strict Off
        ' lets the Object hook be assigned without an explicit cast.
        m_pApp = hook
    End Sub

    ''' <summary>
    ''' Returns Nothing, so no tooltip text is supplied.
    ''' </summary>
    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property
End Class
End Namespace
#End Region

#Region "Command cmdPnd"
Namespace SWAT_InputFileGen
''' <summary>
''' Same COM layout as cmdOps, with its own GUID triple and ProgId. Each class in this file needs
''' distinct values for COM to tell the commands apart.
''' </summary>
<ComClass("8CC4EDEF-F18D-4269-BC78-981A86017A18", "0927FB7F-461E-4584-ABD4-09C55F1C68AF", "555EEF4F-7DA9-41A8-9437-842C1BCCD502"), _
 ProgId("SWAT_InputFileGen.cmdPnd")> Public Class cmdPnd
    Implements ESRI.ArcGIS.SystemUI.ICommand

    '<summary> Required method for ArcGIS Component Category registration -
    'Do not modify the contents of this method with the code editor. </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ' COM registration (for example regasm) calls this with the class's registry key.
        ' MxCommands.Register adds the class to the ArcMap commands component category so that
        ' ArcMap offers it as a command.
        MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' Runs on unregistration and removes the category entry written by Reg for the same key.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' Parameterless so COM can instantiate the class; the hook is supplied afterwards by OnCreate.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            ' Display text only; the command's identifier is the separate Name property.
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
        End Get
    End Property
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Reads as (bChm And bWeat) Or bWritesEnabled. With bChm True and bWeat False the
            ' command stays disabled unless bWritesEnabled is True.
            If bChm And bWeat Or bWritesEnabled Then
                Enabled = True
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
            Name = "Pond Data"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' Same ordering as the other commands: Init receives the stored hook before pnd runs.
        Init(m_pApp)
        pnd()
        ' Reached only if pnd returns without throwing; pnd's outcome is not checked.
        MsgBox("Finished writing PND table.", MsgBoxStyle.Information, "ArcSWAT")
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' Overwrites the shared m_pApp, the same variable the other commands assign.
        m_pApp = hook
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property
End Class
End Namespace
#End Region

#Region "Command Bsn"
Namespace SWAT_InputFileGen
''' <summary>
''' Own GUID triple and ProgId; the ComClass pattern is otherwise identical to the classes above.
''' </summary>
<ComClass("740087D4-2DB1-4D1C-B521-EE6F4AC0F3CF", "DE8D2D82-05D0-45E4-AAD0-8AEFC23F1E8C", "BE8FC6CC-ADE8-4020-BC8D-052561DFCF97"), _
 ProgId("SWAT_InputFileGen.cmdBsn")> Public Class cmdBsn
    Implements ESRI.ArcGIS.SystemUI.ICommand

    '<summary> Required method for ArcGIS Component Category registration -
    'Do not modify the contents of this method with the code editor. </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ' Places cmdBsn in the ArcMap commands category under the key COM passes in.
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ' Removes the category entry made by Reg.
        MxCommands.Unregister(regKey)
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            ' The caption differs from Name below only in the case of the extension.
            Caption = "Write Watershed General Data (.bsn)"
        End Get
    End Property
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Category = "SWAT Tools"
        End Get
    End Property
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Evaluates as (bOps And bWeat) Or bWritesEnabled. For example, bOps True and bWeat
            ' True enables the command even when bWritesEnabled is False.
            If bOps And bWeat Or bWritesEnabled Then
                Enabled = True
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
            ' Name is the identifier rather than display text, so it does not need to change
            ' together with the caption.
            Name = "Write Watershed General Data (.BSN)"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        Init(m_pApp)
        ' Runs after Init has received the stored hook; the message below does not depend on any
        ' result from bsn.
        bsn()
        MsgBox("Finished writing BSN table.", MsgBoxStyle.Information, "ArcSWAT")
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' Stores the hook for Init to use in OnClick.
        m_pApp = hook
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property
End Class
End Namespace
#End Region

#Region "Command Chm"
Namespace SWAT_InputFileGen
''' <summary>
''' Own GUID triple and ProgId, following the same ComClass pattern.
''' </summary>
<ComClass("78FCAA34-A0E0-4F56-96FA-53C6BE0965F0", "AF1E53B7-FB41-42E1-8C1B-339376F3E107", "B7B1BA9B-9546-4877-B79C-6EF08F9B2098"), _
 ProgId("SWAT_InputFileGen.cmdChm")> Public Class cmdChm
    Implements ESRI.ArcGIS.SystemUI.ICommand

    '<summary> Required method for ArcGIS Component Category registration -
    'Do not modify the contents of this method with the code editor. </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ' Adds this command to the ArcMap commands category during COM registration.
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ' Reverses Reg during unregistration.
        MxCommands.Unregister(regKey)
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property
    ''' <summary>
    ''' Caption shown to the user; Name below uses lower-case wording.
    ''' </summary>
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Caption = "Write Soil Chemical Data (.chm)"
        End Get
    End Property
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Category = "SWAT Tools"
        End Get
    End Property
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property
    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
        End Get
    End Property
    ''' <summary>
    ''' Members appear in a different order here than in the other classes, which has no effect
    ''' because the Implements clause ties each property to the interface.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Reads as (bMgt And bWeat) Or bWritesEnabled; bMgt True alone is not enough while
            ' bWeat is False.
            If bMgt And bWeat Or bWritesEnabled Then
                Enabled = True
            End If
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
            Name = "soil chemical data"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        Init(m_pApp)
        ' Called only after Init, like every writer in this file; any exception skips the message.
        chm()
        MsgBox("Finished writing CHM table.", MsgBoxStyle.Information, "ArcSWAT")
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' Shares m_pApp with the other command classes.
        m_pApp = hook
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property
End Class
End Namespace
#End Region

#Region "Command cmdMgt"
Namespace SWAT_InputFileGen
''' <summary>
''' Own GUID triple and ProgId, otherwise the same COM layout.
''' </summary>
<ComClass("5B8F0EFE-6DF2-455D-87F5-E4B561003ABB", "DF0D6389-5721-4614-97E0-BC5D35DAA275", "97881080-52F6-4B27-BD31-1487A79A7614"), _
 ProgId("SWAT_InputFileGen.cmdMgt")> Public Class cmdMgt
    Implements ESRI.ArcGIS.SystemUI.ICommand

    '<summary> Required method for ArcGIS Component Category registration -
    'Do not modify the contents of this method with the code editor. </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ' Registers the command in the ArcMap commands category.
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ' Removes the registration made by Reg.
        MxCommands.Unregister(regKey)
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property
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
        End Get
    End Property
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Evaluates as (bWus And bWeat) Or bWritesEnabled.
            If bWus And bWeat Or bWritesEnabled Then
                Enabled = True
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
            Name = "Management Data"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        Init(m_pApp)
        ' The result of mgt is used as the condition, so it decides which message appears; with
        ' Option Strict Off a non-Boolean result is converted implicitly. This is the only command
        ' here that reports a failure outcome.
        If mgt() Then
            MsgBox("Finished writing MGT table.", MsgBoxStyle.Information, "ArcSWAT")
        Else
            ' Uses the Information style even on failure, so only the message text tells the user
            ' that writing did not succeed.
            MsgBox("Writing MGT table NOT successful.", MsgBoxStyle.Information, "ArcSWAT")
        End If

    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' Stores the hook in the shared m_pApp used by OnClick.
        m_pApp = hook
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property
End Class
End Namespace
#End Region

#Region "Command cmdCio"
Namespace SWAT_InputFileGen
''' <summary>
''' Own GUID triple and ProgId in the same ComClass pattern.
''' </summary>
<ComClass("C9360F40-C395-47E1-BDE0-8A8F99CCB567", "8FA54167-62C7-46A0-8F08-F71263D8FD1C", "3EA718E0-FB50-49BF-BF79-308AC3A1963A"), _
 ProgId("SWAT_InputFileGen.cmdCio")> Public Class cmdCio
    Implements ESRI.ArcGIS.SystemUI.ICommand

    '<summary> Required method for ArcGIS Component Category registration -
    'Do not modify the contents of this method with the code editor. </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ' Adds the command to the ArcMap commands category during registration.
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ' Reverses Reg.
        MxCommands.Unregister(regKey)
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            ' The caption ends with a trailing space, and Name does as well; both spaces are part
            ' of the strings ArcMap receives.
            Caption = "Write Master Watershed File (.cio) "
        End Get
    End Property
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Category = "SWAT Tools"
        End Get
    End Property
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Reads as (bWwq And bWeat) Or bWritesEnabled.
            If bWwq And bWeat Or bWritesEnabled Then
                Enabled = True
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
            Name = "Write Master Watershed File (.CIO) "
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        Init(m_pApp)
        ' Runs after Init; the message below appears whenever cio returns normally.
        cio()
        MsgBox("Finished writing CIO table.", MsgBoxStyle.Information, "ArcSWAT")
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' Overwrites the shared hook variable.
        m_pApp = hook
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property
End Class
End Namespace
#End Region

#Region "Command cmdFig"
Namespace SWAT_InputFileGen
''' <summary>
''' Own GUID triple and ProgId, matching the layout of the other commands.
''' </summary>
<ComClass("45930305-60CD-4CD6-BD56-E3D3893F8965", "4FF038BB-2FC0-4D1A-9B99-53E0A4A281DF", "64AE6235-4853-4569-9B38-144AFA651A6F"), _
 ProgId("SWAT_InputFileGen.cmdFig")> Public Class cmdFig
    Implements ESRI.ArcGIS.SystemUI.ICommand

    '<summary> Required method for ArcGIS Component Category registration -
    'Do not modify the contents of this method with the code editor. </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ' Registers this command in the ArcMap commands category.
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ' Removes the registration made by Reg.
        MxCommands.Unregister(regKey)
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Caption = "Write Configuration File (.fig)"
        End Get
    End Property
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Category = "SWAT Tools"
        End Get
    End Property
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Only bWeat or bWritesEnabled is tested, so this command needs no table-specific
            ' flag. For example, bWeat True on its own enables it, whereas the others also need
            ' their own flag.
            If bWeat Or bWritesEnabled Then
                Enabled = True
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
            Name = "configuration file"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        Init(m_pApp)
        ' Called after Init receives the stored hook; an exception here skips the message.
        fig()
        MsgBox("Finished writing FIG table.", MsgBoxStyle.Information, "ArcSWAT")
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' Stores the hook in the shared m_pApp.
        m_pApp = hook
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property
End Class
End Namespace
#End Region

#Region "Command cmdGw"
Namespace SWAT_InputFileGen
''' <summary>
''' The ProgId spells cmdGW with a capital W while the class is named cmdGw. COM clients use the
''' ProgId string exactly as written here.
''' </summary>
<ComClass("7D99B162-A586-49D5-B260-05DB71079506", "4E878C5E-B337-4253-B5B5-D92B72DB3577", "DF678E08-F52E-4368-818D-0D4733EB2BE3"), _
 ProgId("SWAT_InputFileGen.cmdGW")> Public Class cmdGw
    Implements ESRI.ArcGIS.SystemUI.ICommand

    '<summary> Required method for ArcGIS Component Category registration -
    'Do not modify the contents of this method with the code editor. </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ' Registers the command in the ArcMap commands category.
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ' Reverses Reg.
        MxCommands.Unregister(regKey)
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Caption = "Write Groundwater Data (.gw)"
        End Get
    End Property
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Category = "SWAT Tools"
        End Get
    End Property
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Evaluates as (bRte And bWeat) Or bWritesEnabled.
            If bRte And bWeat Or bWritesEnabled Then
                Enabled = True
            End If
        End Get
    End Property
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
        End Get
    End Property
    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
        End Get
    End Property
    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
        End Get
    End Property
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Name = "Groundwater Data"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        Init(m_pApp)
        ' Runs after Init; the message is shown only if gw returns without throwing.
        gw()
        MsgBox("Finished writing GW table.", MsgBoxStyle.Information, "ArcSWAT")

    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' Shares m_pApp with every other command in this file.
        m_pApp = hook
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property
End Class
End Namespace
#End Region

#Region "Command cmdHru"
Namespace SWAT_InputFileGen
''' <summary>
''' Own GUID triple and ProgId in the same ComClass pattern.
''' </summary>
<ComClass("0552B239-A5C4-452E-842A-7A014224B18B", "0518B0C2-5588-4B08-9937-14F873A59F05", "290ECDD2-F52F-4CBA-9952-F7F1FD3CCDF1"), _
 ProgId("SWAT_InputFileGen.cmdHru")> Public Class cmdHru
    Implements ESRI.ArcGIS.SystemUI.ICommand

    '<summary> Required method for ArcGIS Component Category registration -
    'Do not modify the contents of this method with the code editor. </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ' Registers the command in the ArcMap commands category.
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ' Removes the registration made by Reg.
        MxCommands.Unregister(regKey)
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property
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
        End Get
    End Property
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Reads as (bSub And bWeat) Or bWritesEnabled; with bSub False the command is enabled
            ' only through bWritesEnabled.
            If bSub And bWeat Or bWritesEnabled Then
                Enabled = True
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
            Name = "HRU General Data"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        Init(m_pApp)
        ' Writer call; Init has already received the stored hook, and any exception skips the
        ' message below.
        hru()
        MsgBox("Finished writing HRU table.", MsgBoxStyle.Information, "ArcSWAT")
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' Stores the hook that the next OnClick of any command will pass to Init.
        m_pApp = hook
    End Sub

    ''' <summary>
    ''' Returns Nothing, as every Tooltip in this file does.
    ''' </summary>
    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property
End Class
End Namespace
#End Region
