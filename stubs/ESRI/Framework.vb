' Stand-in for ArcObjects (ESRI.ArcGIS.Framework): the application the parts are hooked to (the
' host, stubs/ArcMap, implements IApplication), its templates, status bar and progress dialogs.

Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Framework

    Public Enum esriProgressAnimationTypes
        esriProgressSpinner = 0
    End Enum

    Public Enum esriDockFlags
        esriDockHide = 0
        esriDockLeft = 1
    End Enum

    Public Interface IApplication
        Property Caption() As String
        ReadOnly Property Document() As IDocument
        ReadOnly Property StatusBar() As IStatusBar
        ReadOnly Property Templates() As ITemplates
        ReadOnly Property hWnd() As Integer
        Property CurrentTool() As ICommandItem
        Function FindExtensionByCLSID(ByVal extensionCLSID As UID) As IExtension
        Function FindExtensionByName(ByVal extensionName As String) As IExtension
        Sub NewDocument(ByVal selectTemplate As Boolean, Optional ByVal templatePath As String = "")
        Sub OpenDocument(Optional ByVal path As String = "")
        Sub SaveDocument(Optional ByVal saveAsPath As String = "")
        Sub Shutdown()
    End Interface

    Public Interface IDocument
        ReadOnly Property Title() As String
        ReadOnly Property CommandBars() As Object
    End Interface

    ''' <summary>The templates of the open document: item 0 is the normal template, the last item
    ''' is the document itself.</summary>
    Public Interface ITemplates
        ReadOnly Property Count() As Integer
        Default ReadOnly Property Item(ByVal index As Integer) As String
    End Interface

    Public Interface ICommandItem
        Sub Delete()
        Sub Execute()
        ReadOnly Property Command() As Object
    End Interface

    Public Interface IRootLevelMenu
    End Interface

    Public Interface IProgressDialog2
        Inherits IStepProgressor
        Property Description() As String
        Property Title() As String
        Property Animation() As Integer
        Property CancelEnabled() As Boolean
        Sub ShowDialog()
        Sub HideDialog()
    End Interface

    Public Interface IProgressDialogFactory
        Function Create(ByVal trackCancel As ITrackCancel, ByVal hWnd As Integer) As IStepProgressor
    End Interface

    ''' <summary>Makes progress dialogs that keep their settings and draw nothing.</summary>
    Public Class ProgressDialogFactory
        Implements IProgressDialogFactory
        Public Function Create(ByVal trackCancel As ITrackCancel, ByVal hWnd As Integer) As IStepProgressor Implements IProgressDialogFactory.Create
            Return New ProgressDialog
        End Function
    End Class

    Public Class ProgressDialogFactoryClass
        Inherits ProgressDialogFactory
    End Class

    Public Class ProgressDialog
        Inherits StepProgressor
        Implements IProgressDialog2
        Public Property Description() As String Implements IProgressDialog2.Description
        Public Property Title() As String Implements IProgressDialog2.Title
        Public Property Animation() As Integer Implements IProgressDialog2.Animation
        Public Property CancelEnabled() As Boolean Implements IProgressDialog2.CancelEnabled
        Public Sub ShowDialog() Implements IProgressDialog2.ShowDialog
            Show()
        End Sub
        Public Sub HideDialog() Implements IProgressDialog2.HideDialog
            Hide()
        End Sub
    End Class

    ''' <summary>A toolbar or menu of the host: Add puts a command (by UID) on it.</summary>
    Public Interface ICommandBar
        Sub Add(Optional ByVal id As Object = Nothing)
        Sub Dock(Optional ByVal dockFlags As Object = Nothing, Optional ByVal referenceBar As Object = Nothing)
        Function IsVisible() As Object
        Sub Popup(Optional ByVal x As Object = Nothing, Optional ByVal y As Object = Nothing)
    End Interface

    ''' <summary>The host's command bars: Find gives the item of a command (ICommandItem) or a
    ''' toolbar (ICommandBar) by UID; Create makes a new bar (a shortcut menu).</summary>
    Public Interface ICommandBars
        Function Create(Optional ByVal name As Object = Nothing, Optional ByVal barType As Object = Nothing) As Object
        Function Find(Optional ByVal identifier As Object = Nothing, Optional ByVal noRecurse As Object = Nothing, Optional ByVal noCreate As Object = Nothing) As Object
    End Interface

End Namespace
