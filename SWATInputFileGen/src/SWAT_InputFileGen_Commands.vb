' Defines ten ArcMap commands, one for each SWAT input table (bsn, chm, cio, fig, gw, hru, mgt,
' ops, pnd, rte), each of which runs that table's write routine. ArcMap hands each command its
' application object through OnCreate, which stores it in m_pApp, a variable that is not a member
' of any class here and so is shared by all of them. On a click the command passes that object to
' init, then calls its own write routine, then shows a message box. Each Enabled getter reads
' shared Boolean flags, so a command can be clicked only when its own prerequisite flag and bWeat
' are both set, or when bWritesEnabled is set. The COM attributes, GUID constants and Reg/Unreg
' functions let COM registration place the classes in ArcMap's command category.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports SWATWriteFcode
Imports System.IO
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.DataSourcesOleDB
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto


Namespace SWAT_InputFileGen
'*******************************************************************************************************************************************************
'BSN table
'*******************************************************************************************************************************************************
<System.Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdBsn")> _
<ComClass(cmdBsn.ClassId, cmdBsn.InterfaceId, cmdBsn.EventsId)> _
Public Class cmdBsn
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Runs when the assembly is registered for COM; the ArcGIS ADF helper adds this class to the
    ''' MxCommands component category under the given registry key, which is how ArcMap finds it and
    ''' lists it under the Category string below.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        'Register the Managed ArcGIS Command Component
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' Runs on COM unregistration and removes the class from the MxCommands category, reversing
    ''' what Reg did for the same key.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        'Unregister the Managed ArcGIS Command Component
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' Public parameterless constructor, which COM needs in order to create the object through the
    ''' ComClass registration.
    ''' </summary>
    Public Sub New()
        ' The class inherits only from Object, so this base call does no setup of its own.
        MyBase.New()
    End Sub

    ''' <summary>
    ''' ArcMap calls this when the user clicks the command; the steps run in a fixed order: init,
    ''' then the table writer, then the message.
    ''' </summary>
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' init receives the application object that OnCreate stored, so this relies on OnCreate
        ' having run first; it is called again on every click rather than once, so each write
        ' starts after a fresh init.
        Call init(m_pApp)
        ' bsn is called as a statement and gives no result here, so this command has no way to
        ' tell success from failure.
        bsn()
        ' Shown whenever bsn returns normally; if bsn throws, this message is skipped and the
        ' exception leaves OnClick.
        MsgBox("Finished writing BSN table.", MsgBoxStyle.Information, "ArcSWAT")
    End Sub

    ''' <summary>
    ''' ArcMap passes its application object as hook when it creates the command. Because m_pApp is
    ''' shared with the other command classes, each command's OnCreate overwrites the same variable.
    ''' </summary>
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        'Initialize the Managed ArcGIS Command Component
        m_pApp = hook
    End Sub
#End Region

    'GUIDs for the component and events
    Public Const ClassId As String = "740087D4-2DB1-4D1C-B521-EE6F4AC0F3CF"
    ''' <summary>
    ''' Together with ClassId, these are the COM class, interface and events GUIDs that the ComClass
    ''' attribute uses for this command. Changing any of them gives the command a new COM identity,
    ''' so anything registered or stored under the old GUIDs no longer matches it.
    ''' </summary>
    Public Const InterfaceId As String = "DE8D2D82-05D0-45E4-AAD0-8AEFC23F1E8C"
    Public Const EventsId As String = "BE8FC6CC-ADE8-4020-BC8D-052561DFCF97"
    ''' <summary>
    ''' The getter has no Return, so VB yields the Integer default 0, meaning the command supplies
    ''' no bitmap handle.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    ''' <summary>
    ''' Caption is the text shown on the button or menu item. It is a separate string from Name
    ''' below, so editing one leaves the other unchanged.
    ''' </summary>
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write Watershed General Data (.bsn)"
        End Get
    End Property
    ''' <summary>
    ''' Every command class here returns this same category string, so they appear together in
    ''' ArcMap's Customize dialog.
    ''' </summary>
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "SWAT Tools"
        End Get
    End Property
    ''' <summary>
    ''' Empty getter, so it returns the Boolean default False and the command is never drawn as
    ''' checked.
    ''' </summary>
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get

        End Get
    End Property
    ''' <summary>
    ''' ArcMap polls this to grey the command out or enable it; the result depends only on shared
    ''' flags, not on anything stored in this class.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' In VB, And binds tighter than Or, so this reads (bOps And bWeat) Or bWritesEnabled.
            ' For example, bOps True, bWeat False and bWritesEnabled False gives False; if
            ' bWritesEnabled is True, the result is True whatever the other two flags are.
            If (bOps = True And bWeat = True Or bWritesEnabled = True) Then Return True
            ' Reached when neither the flag pair nor the override holds, which leaves the command
            ' disabled.
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Returns the Integer default 0, so no help topic is attached.
    ''' </summary>
    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get

        End Get
    End Property
    ''' <summary>
    ''' Returns Nothing, the String default, so no help file is named.
    ''' </summary>
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get

        End Get
    End Property
    ''' <summary>
    ''' Returns Nothing, so the command gives no status-bar message.
    ''' </summary>
    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get

        End Get
    End Property
    ''' <summary>
    ''' Name is the command's programmatic name, separate from Caption; here it differs from the
    ''' caption only in the upper-case extension.
    ''' </summary>
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "Write Watershed General Data (.BSN)"
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing, so the command itself supplies no tooltip text.
    ''' </summary>
    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property
End Class

'*******************************************************************************************************************************************************
'CHM table
'*******************************************************************************************************************************************************
<System.Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdChm")> _
<ComClass(cmdChm.ClassId, cmdChm.InterfaceId, cmdChm.EventsId)> _
Public Class cmdChm
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' COM registration hook; adds this class to ArcMap's MxCommands category so the chemical-data
    ''' command can be found and placed on a toolbar.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        'Register the Managed ArcGIS Command Component
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' COM unregistration hook; removes the class from MxCommands under the same key.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        'Unregister the Managed ArcGIS Command Component
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' Parameterless constructor needed for COM creation.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Runs the same click sequence as the other commands: init with the stored hook, then the
    ''' write routine, then a notice.
    ''' </summary>
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' Depends on m_pApp having been set by an earlier OnCreate; since m_pApp is shared, it
        ' holds whichever hook was stored last.
        Call init(m_pApp)
        ' chm is called as a statement and returns nothing that is checked.
        chm()
        ' Shown after chm returns normally, whether or not it wrote anything.
        MsgBox("Finished writing CHM table.", MsgBoxStyle.Information, "ArcSWAT")
    End Sub

    ''' <summary>
    ''' Stores ArcMap's application object in the shared m_pApp for later OnClick calls.
    ''' </summary>
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        'Initialize the Managed ArcGIS Command Component
        m_pApp = hook
    End Sub
#End Region

    'GUIDs for the component and events
    Public Const ClassId As String = "78FCAA34-A0E0-4F56-96FA-53C6BE0965F0"
    ''' <summary>
    ''' The COM interface and events GUIDs, which pair with ClassId in the ComClass attribute; they
    ''' must stay unique across the command classes.
    ''' </summary>
    Public Const InterfaceId As String = "AF1E53B7-FB41-42E1-8C1B-339376F3E107"
    Public Const EventsId As String = "B7B1BA9B-9546-4877-B79C-6EF08F9B2098"
    ''' <summary>
    ''' No Return, so 0 is returned and no bitmap is supplied.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property
    ''' <summary>
    ''' Menu or button text for the soil chemical command.
    ''' </summary>
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            ' The extension in parentheses is part of the display text only; nothing here uses it
            ' as a file name.
            Return "Write Soil Chemical Data (.chm)"
        End Get
    End Property
    ''' <summary>
    ''' Same category string as the other commands, which groups them in the Customize dialog.
    ''' </summary>
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "SWAT Tools"
        End Get
    End Property
    ''' <summary>
    ''' Returns False by default, so the command never shows as checked.
    ''' </summary>
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property
    ''' <summary>
    ''' Returns 0 by default, so no help topic is attached.
    ''' </summary>
    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
        End Get
    End Property
    ''' <summary>
    ''' Chemical data depends on bMgt rather than on the flag of the command that precedes it in
    ''' this file.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Parsed as (bMgt And bWeat) Or bWritesEnabled. With bMgt True and bWeat True it is
            ' enabled; with bMgt False it stays disabled unless bWritesEnabled is True.
            If (bMgt = True And bWeat = True Or bWritesEnabled = True) Then Return True
            ' Any other combination of flags disables the command.
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Returns Nothing, so no help file is named.
    ''' </summary>
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
        End Get
    End Property
    ''' <summary>
    ''' Returns Nothing, so no status-bar message is given.
    ''' </summary>
    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
        End Get
    End Property
    ''' <summary>
    ''' This Name is lower-case descriptive text and does not match the Caption wording.
    ''' </summary>
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "soil chemical data"
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing, so no tooltip is supplied.
    ''' </summary>
    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property
End Class

'*******************************************************************************************************************************************************
'CIO table
'*******************************************************************************************************************************************************
<ComClass(cmdCio.ClassId, cmdCio.InterfaceId, cmdCio.EventsId), System.Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdCio")> _
Public Class cmdCio
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Registers the master-file command in MxCommands during COM registration.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        'Register the Managed ArcGIS Command Component
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' Removes the master-file command from MxCommands during COM unregistration.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        'Unregister the Managed ArcGIS Command Component
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' Parameterless constructor required for COM activation.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Same init, write, then message sequence as the other commands.
    ''' </summary>
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' Uses the shared m_pApp stored by OnCreate.
        Call init(m_pApp)
        ' cio runs with no result checked.
        cio()
        ' Reports completion once cio has returned without an exception.
        MsgBox("Finished writing CIO table.", MsgBoxStyle.Information, "ArcSWAT")

    End Sub

    ''' <summary>
    ''' Keeps ArcMap's hook in the shared m_pApp.
    ''' </summary>
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        'Initialize the Managed ArcGIS Command Component
        m_pApp = hook
    End Sub
#End Region

    'GUIDs for the component and events
    Public Const ClassId As String = "C9360F40-C395-47E1-BDE0-8A8F99CCB567"
    ''' <summary>
    ''' COM interface and events GUIDs used with ClassId by the ComClass attribute.
    ''' </summary>
    Public Const InterfaceId As String = "8FA54167-62C7-46A0-8F08-F71263D8FD1C"
    Public Const EventsId As String = "3EA718E0-FB50-49BF-BF79-308AC3A1963A"
    ''' <summary>
    ''' Default 0, so no bitmap is supplied.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property
    ''' <summary>
    ''' The caption string ends with a space, which is shown as part of the text.
    ''' </summary>
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write Master Watershed File (.cio) "
        End Get
    End Property
    ''' <summary>
    ''' Groups this command with the other commands in the same category.
    ''' </summary>
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "SWAT Tools"
        End Get
    End Property
    ''' <summary>
    ''' Default False, so the command is never checked.
    ''' </summary>
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property
    ''' <summary>
    ''' The master-file command is gated on bWwq together with bWeat.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Evaluates as (bWwq And bWeat) Or bWritesEnabled. For example, bWwq True, bWeat True
            ' and bWritesEnabled False gives True; all three False gives False.
            If (bWwq = True And bWeat = True Or bWritesEnabled = True) Then Return True
            ' Disabled in every case the condition above does not cover.
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Default 0, so no help topic is attached.
    ''' </summary>
    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
        End Get
    End Property
    ''' <summary>
    ''' Default Nothing, so no help file is named.
    ''' </summary>
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get

        End Get
    End Property
    ''' <summary>
    ''' Default Nothing, so no status message is given.
    ''' </summary>
    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
        End Get
    End Property
    ''' <summary>
    ''' The programmatic name repeats the caption with an upper-case extension, including the
    ''' trailing space.
    ''' </summary>
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "Write Master Watershed File (.CIO) "
        End Get
    End Property

    ''' <summary>
    ''' Default Nothing, so no tooltip is supplied.
    ''' </summary>
    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property
End Class

'*******************************************************************************************************************************************************
'FIG table
'*******************************************************************************************************************************************************
<ComClass(cmdFig.ClassId, cmdFig.InterfaceId, cmdFig.EventsId), _
 System.Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdFig")> _
Public Class cmdFig
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Registers the configuration-file command in MxCommands.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        'Register the Managed ArcGIS Command Component
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' Unregisters the configuration-file command from MxCommands.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        'Unregister the Managed ArcGIS Command Component
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' Parameterless constructor for COM creation.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Click sequence: init with the stored hook, then fig, then the message.
    ''' </summary>
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' m_pApp must already hold the hook from OnCreate.
        Call init(m_pApp)
        ' fig returns nothing that is inspected.
        fig()
        ' Shown only if fig returns normally.
        MsgBox("Finished writing FIG table.", MsgBoxStyle.Information, "ArcSWAT")
    End Sub

    ''' <summary>
    ''' Stores the hook in the variable shared by all the commands.
    ''' </summary>
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        'Initialize the Managed ArcGIS Command Component
        m_pApp = hook
    End Sub
#End Region

    'GUIDs for the component and events
    Public Const ClassId As String = "45930305-60CD-4CD6-BD56-E3D3893F8965"
    ''' <summary>
    ''' COM interface and events GUIDs paired with ClassId.
    ''' </summary>
    Public Const InterfaceId As String = "4FF038BB-2FC0-4D1A-9B99-53E0A4A281DF"
    Public Const EventsId As String = "64AE6235-4853-4569-9B38-144AFA651A6F"
    ''' <summary>
    ''' Default 0, so no bitmap is supplied.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    ''' <summary>
    ''' Display text for the configuration-file command.
    ''' </summary>
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get

            Return "Write Configuration File (.fig)"
        End Get
    End Property
    ''' <summary>
    ''' Same grouping category as the other commands.
    ''' </summary>
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "SWAT Tools"
        End Get
    End Property
    ''' <summary>
    ''' Default False, so the command is never checked.
    ''' </summary>
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property
    ''' <summary>
    ''' Of the ten commands here, this is the only one that needs just bWeat, with no second
    ''' prerequisite flag.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' True when bWeat or bWritesEnabled is True. For example, bWeat True alone enables it;
            ' both False disables it.
            If (bWeat = True Or bWritesEnabled = True) Then Return True
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Default 0, so no help topic is attached.
    ''' </summary>
    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
        End Get
    End Property
    ''' <summary>
    ''' Default Nothing, so no help file is named.
    ''' </summary>
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
        End Get
    End Property
    ''' <summary>
    ''' Default Nothing, so no status message is given.
    ''' </summary>
    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
        End Get
    End Property
    ''' <summary>
    ''' Short lower-case programmatic name, distinct from the caption.
    ''' </summary>
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "configuration file"
        End Get
    End Property

    ''' <summary>
    ''' Default Nothing, so no tooltip is supplied.
    ''' </summary>
    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property
End Class

'*******************************************************************************************************************************************************
'GW table
'*******************************************************************************************************************************************************
<Microsoft.VisualBasic.ComClass(cmdGw.ClassId, cmdGw.InterfaceId, cmdGw.EventsId), System.Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdGW")> _
Public Class cmdGw
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Registers the groundwater command in MxCommands.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        'Register the Managed ArcGIS Command Component
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' Unregisters the groundwater command from MxCommands.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        'Unregister the Managed ArcGIS Command Component
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' Parameterless constructor for COM creation.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Same three-step click sequence as the other commands.
    ''' </summary>
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' init takes the shared hook stored by OnCreate.
        Call init(m_pApp)
        ' gw is called with no result checked.
        gw()
        ' Completion notice, skipped if gw throws.
        MsgBox("Finished writing GW table.", MsgBoxStyle.Information, "ArcSWAT")
    End Sub

    ''' <summary>
    ''' Saves ArcMap's application object in the shared m_pApp.
    ''' </summary>
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        'Initialize the Managed ArcGIS Command Component
        m_pApp = hook
    End Sub
#End Region

    'GUIDs for the component and events
    Public Const ClassId As String = "7D99B162-A586-49D5-B260-05DB71079506"
    ''' <summary>
    ''' COM interface and events GUIDs used with ClassId by ComClass.
    ''' </summary>
    Public Const InterfaceId As String = "4E878C5E-B337-4253-B5B5-D92B72DB3577"
    Public Const EventsId As String = "DF678E08-F52E-4368-818D-0D4733EB2BE3"
    ''' <summary>
    ''' Default 0, so no bitmap is supplied.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    ''' <summary>
    ''' Caption for the groundwater command.
    ''' </summary>
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write Groundwater Data (.gw)"
        End Get
    End Property
    ''' <summary>
    ''' Same category as the other commands.
    ''' </summary>
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "SWAT Tools"
        End Get
    End Property
    ''' <summary>
    ''' Default False, so the command is never checked.
    ''' </summary>
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property
    ''' <summary>
    ''' Groundwater is gated on bRte together with bWeat.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Read as (bRte And bWeat) Or bWritesEnabled. For example, bRte True and bWeat False
            ' gives False unless bWritesEnabled is True.
            If (bRte = True And bWeat = True Or bWritesEnabled = True) Then Return True
            ' All other flag states disable the command.
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Default Nothing, so no help file is named.
    ''' </summary>
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
        End Get
    End Property
    ''' <summary>
    ''' Default 0, so no help topic is attached.
    ''' </summary>
    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
        End Get
    End Property
    ''' <summary>
    ''' Default Nothing, so no status message is given.
    ''' </summary>
    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
        End Get
    End Property
    ''' <summary>
    ''' Programmatic name in title case without the extension.
    ''' </summary>
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "Groundwater Data"
        End Get
    End Property

    ''' <summary>
    ''' Default Nothing, so no tooltip is supplied.
    ''' </summary>
    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property
End Class

'*******************************************************************************************************************************************************
'HRU table
'*******************************************************************************************************************************************************
<System.Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdHru")> _
<ComClass(cmdHru.ClassId, cmdHru.InterfaceId, cmdHru.EventsId)> _
Public Class cmdHru
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Registers the HRU command in MxCommands.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        'Register the Managed ArcGIS Command Component
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' Unregisters the HRU command from MxCommands.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        'Unregister the Managed ArcGIS Command Component
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' Parameterless constructor for COM creation.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' init, then hru, then the message, in that order.
    ''' </summary>
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' Passes the shared hook set by OnCreate.
        Call init(m_pApp)
        ' hru's outcome is not checked here.
        hru()
        ' Shown once hru returns normally.
        MsgBox("Finished writing HRU table.", MsgBoxStyle.Information, "ArcSWAT")
    End Sub

    ''' <summary>
    ''' Stores the hook in the shared m_pApp.
    ''' </summary>
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        'Initialize the Managed ArcGIS Command Component
        m_pApp = hook
    End Sub
#End Region

    'GUIDs for the component and events
    Public Const ClassId As String = "0552B239-A5C4-452E-842A-7A014224B18B"
    ''' <summary>
    ''' COM interface and events GUIDs paired with ClassId.
    ''' </summary>
    Public Const InterfaceId As String = "0518B0C2-5588-4B08-9937-14F873A59F05"
    Public Const EventsId As String = "290ECDD2-F52F-4CBA-9952-F7F1FD3CCDF1"
    ''' <summary>
    ''' Default 0, so no bitmap is supplied.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    ''' <summary>
    ''' Caption for the HRU command.
    ''' </summary>
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write HRU General Data (.hru)"
        End Get
    End Property
    ''' <summary>
    ''' Same category as the other commands.
    ''' </summary>
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "SWAT Tools"
        End Get
    End Property
    ''' <summary>
    ''' Default False, so the command is never checked.
    ''' </summary>
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property
    ''' <summary>
    ''' The HRU command is gated on bSub together with bWeat.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Equivalent to (bSub And bWeat) Or bWritesEnabled. For example, bSub True and bWeat
            ' True enables it even when bWritesEnabled is False.
            If (bSub = True And bWeat = True Or bWritesEnabled = True) Then Return True
            ' Otherwise the command is disabled.
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Default 0, so no help topic is attached.
    ''' </summary>
    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
        End Get
    End Property
    ''' <summary>
    ''' Default Nothing, so no help file is named.
    ''' </summary>
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
        End Get
    End Property
    ''' <summary>
    ''' Default Nothing, so no status message is given.
    ''' </summary>
    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
        End Get
    End Property
    ''' <summary>
    ''' Programmatic name without the extension.
    ''' </summary>
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "HRU General Data"
        End Get
    End Property

    ''' <summary>
    ''' Default Nothing, so no tooltip is supplied.
    ''' </summary>
    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property
End Class

'*******************************************************************************************************************************************************
'MGT table
'*******************************************************************************************************************************************************
<ComClass(cmdMgt.ClassId, cmdMgt.InterfaceId, cmdMgt.EventsId), System.Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdMgt")> _
Public Class cmdMgt
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Registers the management command in MxCommands.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        'Register the Managed ArcGIS Command Component
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' Unregisters the management command from MxCommands.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        'Unregister the Managed ArcGIS Command Component
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' Parameterless constructor for COM creation.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Of the ten commands here, this is the only one whose writer returns a result that the click
    ''' handler checks.
    ''' </summary>
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' init runs first with the shared hook, as in the other commands.
        Call init(m_pApp)
        ' mgt is used as a Boolean: True leads to the finished message and False to the
        ' not-successful message. An exception from mgt skips both messages.
        If mgt() Then
            MsgBox("Finished writing MGT table.", MsgBoxStyle.Information, "ArcSWAT")
        Else
            ' Uses the Information icon even though it reports a failure.
            MsgBox("Writing MGT table NOT successful.", MsgBoxStyle.Information, "ArcSWAT")
        End If
    End Sub

    ''' <summary>
    ''' Stores the hook in the shared m_pApp.
    ''' </summary>
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        'Initialize the Managed ArcGIS Command Component
        m_pApp = hook
    End Sub
#End Region

    'GUIDs for the component and events
    Public Const ClassId As String = "5B8F0EFE-6DF2-455D-87F5-E4B561003ABB"
    ''' <summary>
    ''' COM interface and events GUIDs used with ClassId by ComClass.
    ''' </summary>
    Public Const InterfaceId As String = "DF0D6389-5721-4614-97E0-BC5D35DAA275"
    Public Const EventsId As String = "97881080-52F6-4B27-BD31-1487A79A7614"
    ''' <summary>
    ''' Default 0, so no bitmap is supplied.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    ''' <summary>
    ''' Caption for the management command.
    ''' </summary>
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write Management Data (.mgt)"
        End Get
    End Property
    ''' <summary>
    ''' Same category as the other commands.
    ''' </summary>
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "SWAT Tools"
        End Get
    End Property
    ''' <summary>
    ''' Default False, so the command is never checked.
    ''' </summary>
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property
    ''' <summary>
    ''' The management command is gated on bWus together with bWeat.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Read as (bWus And bWeat) Or bWritesEnabled. For example, bWus False and bWeat True
            ' gives False unless bWritesEnabled is True.
            If (bWus = True And bWeat = True Or bWritesEnabled = True) Then Return True
            ' Disabled for every other flag combination.
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Default 0, so no help topic is attached.
    ''' </summary>
    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
        End Get
    End Property
    ''' <summary>
    ''' Default Nothing, so no help file is named.
    ''' </summary>
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
        End Get
    End Property
    ''' <summary>
    ''' Default Nothing, so no status message is given.
    ''' </summary>
    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
        End Get
    End Property
    ''' <summary>
    ''' Programmatic name without the extension.
    ''' </summary>
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "Management Data"
        End Get
    End Property

    ''' <summary>
    ''' Default Nothing, so no tooltip is supplied.
    ''' </summary>
    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property
End Class

'*******************************************************************************************************************************************************
'OPS table
'*******************************************************************************************************************************************************
<System.Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdOps")> _
<ComClass(cmdOps.ClassId, cmdOps.InterfaceId, cmdOps.EventsId)> _
Public Class cmdOps
    Implements ESRI.ArcGIS.SystemUI.ICommand

    ''' <summary>
    ''' Parameterless constructor for COM creation; this class declares no ComRegisterFunction or
    ''' ComUnregisterFunction of its own.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' init, then ops, then the message.
    ''' </summary>
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' Uses the shared hook from OnCreate.
        Call init(m_pApp)
        ' ops is called with no result checked.
        ops()
        ' Shown after ops returns normally.
        MsgBox("Finished writing OPS table.", MsgBoxStyle.Information, "ArcSWAT")
    End Sub

    ''' <summary>
    ''' Stores ArcMap's hook in the shared m_pApp.
    ''' </summary>
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        'Initialize the Managed ArcGIS Command Component
        m_pApp = hook
    End Sub

    'GUIDs for the component and events
    Public Const ClassId As String = "3864f80f-4fdd-4c3e-acec-f9bd6f2d97ad"
    ''' <summary>
    ''' These GUIDs are written in lower case; GUID text is parsed without regard to case, so they
    ''' work the same as the upper-case ones in the other classes.
    ''' </summary>
    Public Const InterfaceId As String = "597f89e5-12db-4fa0-a436-3ac1fceff6f2"
    Public Const EventsId As String = "2c27d2ac-0d7d-48d3-8ce5-b38bd943adbf"
    ''' <summary>
    ''' Default 0, so no bitmap is supplied.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    ''' <summary>
    ''' Caption for the operations command.
    ''' </summary>
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write Operations Data (.ops)"
        End Get
    End Property
    ''' <summary>
    ''' Same category as the other commands.
    ''' </summary>
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "SWAT Tools"
        End Get
    End Property
    ''' <summary>
    ''' Default False, so the command is never checked.
    ''' </summary>
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property
    ''' <summary>
    ''' The operations command is gated on bSep together with bWeat.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Evaluates as (bSep And bWeat) Or bWritesEnabled. For example, bSep True and bWeat
            ' True gives True; if both are False, it depends on bWritesEnabled alone.
            If (bSep = True And bWeat = True Or bWritesEnabled = True) Then Return True
            ' Disabled when the condition above is False.
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Default 0, so no help topic is attached.
    ''' </summary>
    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
        End Get
    End Property
    ''' <summary>
    ''' Default Nothing, so no help file is named.
    ''' </summary>
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
        End Get
    End Property
    ''' <summary>
    ''' Default Nothing, so no status message is given.
    ''' </summary>
    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
        End Get
    End Property
    ''' <summary>
    ''' Programmatic name without the extension.
    ''' </summary>
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "Operations Data"
        End Get
    End Property

    ''' <summary>
    ''' Default Nothing, so no tooltip is supplied.
    ''' </summary>
    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property
End Class

'*******************************************************************************************************************************************************
'PND table
'*******************************************************************************************************************************************************
<ComClass(cmdPnd.ClassId, cmdPnd.InterfaceId, cmdPnd.EventsId), System.Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdPnd")> _
Public Class cmdPnd
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Registers the pond command in MxCommands.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        'Register the Managed ArcGIS Command Component
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' Unregisters the pond command from MxCommands.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        'Unregister the Managed ArcGIS Command Component
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' Parameterless constructor for COM creation.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' init, then pnd, then the message.
    ''' </summary>
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' Uses the shared hook stored by OnCreate.
        Call init(m_pApp)
        ' pnd is called with no result checked.
        pnd()
        ' Completion notice, skipped if pnd throws.
        MsgBox("Finished writing PND table.", MsgBoxStyle.Information, "ArcSWAT")
    End Sub
    ''' <summary>
    ''' Stores the hook in the shared m_pApp.
    ''' </summary>
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        'Initialize the Managed ArcGIS Command Component
        m_pApp = hook
    End Sub
#End Region

    'GUIDs for the component and events
    Public Const ClassId As String = "8CC4EDEF-F18D-4269-BC78-981A86017A18"
    ''' <summary>
    ''' COM interface and events GUIDs paired with ClassId.
    ''' </summary>
    Public Const InterfaceId As String = "0927FB7F-461E-4584-ABD4-09C55F1C68AF"
    Public Const EventsId As String = "555EEF4F-7DA9-41A8-9437-842C1BCCD502"
    ''' <summary>
    ''' Default 0, so no bitmap is supplied.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    ''' <summary>
    ''' Caption for the pond command.
    ''' </summary>
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write Pond Data (.pnd)"
        End Get
    End Property
    ''' <summary>
    ''' Same category as the other commands.
    ''' </summary>
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "SWAT Tools"
        End Get
    End Property
    ''' <summary>
    ''' Default False, so the command is never checked.
    ''' </summary>
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property
    ''' <summary>
    ''' The pond command is gated on bChm together with bWeat.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Read as (bChm And bWeat) Or bWritesEnabled. For example, bChm True and bWeat False
            ' stays disabled unless bWritesEnabled is True.
            If (bChm = True And bWeat = True Or bWritesEnabled = True) Then Return True
            ' Disabled otherwise.
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Default 0, so no help topic is attached.
    ''' </summary>
    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
        End Get
    End Property
    ''' <summary>
    ''' Default Nothing, so no help file is named.
    ''' </summary>
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
        End Get
    End Property
    ''' <summary>
    ''' Default Nothing, so no status message is given.
    ''' </summary>
    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
        End Get
    End Property
    ''' <summary>
    ''' Programmatic name without the extension.
    ''' </summary>
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "Pond Data"
        End Get
    End Property

    ''' <summary>
    ''' Default Nothing, so no tooltip is supplied.
    ''' </summary>
    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property
End Class


'*******************************************************************************************************************************************************
'RTE table
'*******************************************************************************************************************************************************
<System.Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdRte")> _
<ComClass(cmdRte.ClassId, cmdRte.InterfaceId, cmdRte.EventsId)> _
Public Class cmdRte
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Registers the main-channel command in MxCommands.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        'Register the Managed ArcGIS Command Component
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' Unregisters the main-channel command from MxCommands.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        'Unregister the Managed ArcGIS Command Component
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' Parameterless constructor for COM creation.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' init, then rte, then the message.
    ''' </summary>
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' Uses the shared hook stored by OnCreate.
        Call init(m_pApp)
        ' rte is called with no result checked.
        rte()
        ' Shown once rte returns normally.
        MsgBox("Finished writing RTE table.", MsgBoxStyle.Information, "ArcSWAT")
    End Sub

    ''' <summary>
    ''' Stores ArcMap's hook in the shared m_pApp.
    ''' </summary>
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        'Initialize the Managed ArcGIS Command Component
        m_pApp = hook
    End Sub
#End Region

    'GUIDs for the component and events
    Public Const ClassId As String = "DE8B98EF-833D-45A1-8813-21A3933A08D0"
    ''' <summary>
    ''' COM interface and events GUIDs used with ClassId by ComClass.
    ''' </summary>
    Public Const InterfaceId As String = "6907FB89-7DBD-4A03-B67E-AF1F8655D0ED"
    Public Const EventsId As String = "E462F56C-CCF4-4C40-AFC4-64E05565526A"
    ''' <summary>
    ''' Default 0, so no bitmap is supplied.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    ''' <summary>
    ''' Caption for the main-channel command.
    ''' </summary>
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write Main Channel Data (.rte)"
        End Get
    End Property
    ''' <summary>
    ''' Same category as the other commands.
    ''' </summary>
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "SWAT Tools"
        End Get
    End Property
    ''' <summary>
    ''' Default False, so the command is never checked.
    ''' </summary>
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property
    ''' <summary>
    ''' The main-channel command is gated on bHru together with bWeat.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Equivalent to (bHru And bWeat) Or bWritesEnabled. For example, bHru True and bWeat
            ' True enables it; bHru False disables it unless bWritesEnabled is True.
            If (bHru = True And bWeat = True Or bWritesEnabled = True) Then Return True
            ' Disabled in all remaining cases.
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Default 0, so no help topic is attached.
    ''' </summary>
    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
        End Get
    End Property
    ''' <summary>
    ''' Default Nothing, so no help file is named.
    ''' </summary>
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
        End Get
    End Property
    ''' <summary>
    ''' Default Nothing, so no status message is given.
    ''' </summary>
    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
        End Get
    End Property
    ''' <summary>
    ''' Programmatic name without the extension.
    ''' </summary>
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "Main Channel Data"
        End Get
    End Property

    ''' <summary>
    ''' Default Nothing, so no tooltip is supplied.
    ''' </summary>
    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property
End Class

End Namespace
