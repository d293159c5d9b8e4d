' Stand-in for ArcObjects (ESRI.ArcGIS.esriSystem): UIDs, extensions, persistence streams,
' arrays, property sets, progressors.

Namespace ESRI.ArcGIS.esriSystem

    Public Enum esriExtensionState
        esriESEnabled = 1
        esriESDisabled = 2
        esriESUnavailable = 4
    End Enum

    Public Interface IUID
        Property Value() As Object
        Sub Generate()
    End Interface

    ''' <summary>Names a class by its ProgId or by a GUID in braces.</summary>
    Public Class UID
        Implements IUID
        Public Property Value() As Object Implements IUID.Value
        Public Sub Generate() Implements IUID.Generate
            Value = "{" & Guid.NewGuid().ToString().ToUpperInvariant() & "}"
        End Sub
    End Class

    Public Class UIDClass
        Inherits UID
    End Class

    Public Interface IExtension
        ReadOnly Property Name() As String
        Sub Startup(ByRef initializationData As Object)
        Sub Shutdown()
    End Interface

    Public Interface IExtensionConfig
        ReadOnly Property Description() As String
        ReadOnly Property ProductName() As String
        Property State() As esriExtensionState
    End Interface

    Public Interface IVariantStream
        Function Read() As Object
        Sub Write(ByVal value As Object)
    End Interface

    Public Interface IPersistVariant
        ReadOnly Property ID() As UID
        Sub Load(ByVal Stream As IVariantStream)
        Sub Save(ByVal Stream As IVariantStream)
    End Interface

    ''' <summary>A stream of values in the order they were written.</summary>
    Public Class VariantStream
        Implements IVariantStream
        Private ReadOnly m_Values As New List(Of Object)
        Private m_Pos As Integer

        Public ReadOnly Property Values() As List(Of Object)
            Get
                Return m_Values
            End Get
        End Property

        Public Function Read() As Object Implements IVariantStream.Read
            If m_Pos >= m_Values.Count Then Return Nothing
            m_Pos += 1
            Return m_Values(m_Pos - 1)
        End Function

        Public Sub Write(ByVal value As Object) Implements IVariantStream.Write
            m_Values.Add(value)
        End Sub
    End Class

    Public Interface IStepProgressor
        Property MinRange() As Integer
        Property MaxRange() As Integer
        Property StepValue() As Integer
        Property Position() As Integer
        Property Message() As String
        Sub [Step]()
        Sub Show()
        Sub Hide()
    End Interface

    ''' <summary>Keeps its range and position; draws nothing.</summary>
    Public Class StepProgressor
        Implements IStepProgressor
        Public Property MinRange() As Integer Implements IStepProgressor.MinRange
        Public Property MaxRange() As Integer = 100 Implements IStepProgressor.MaxRange
        Public Property StepValue() As Integer = 1 Implements IStepProgressor.StepValue
        Public Property Position() As Integer Implements IStepProgressor.Position
        Public Property Message() As String Implements IStepProgressor.Message
        Public Property Visible() As Boolean
        Public Sub [Step]() Implements IStepProgressor.Step
            Position = Math.Min(MaxRange, Position + StepValue)
        End Sub
        Public Sub Show() Implements IStepProgressor.Show
            Visible = True
        End Sub
        Public Sub Hide() Implements IStepProgressor.Hide
            Visible = False
        End Sub
    End Class

    Public Interface IStatusBar
        Property Message(ByVal pane As Integer) As String
        ReadOnly Property ProgressBar() As IStepProgressor
        Sub StepProgressBar()
    End Interface

    ''' <summary>The host's status bar: pane texts and one progress bar.</summary>
    Public Class StatusBar
        Implements IStatusBar
        Private ReadOnly m_Messages As New Dictionary(Of Integer, String)
        Private ReadOnly m_Progress As New StepProgressor

        Public Event MessageChanged(ByVal pane As Integer, ByVal text As String)

        Public Property Message(ByVal pane As Integer) As String Implements IStatusBar.Message
            Get
                Dim s As String = Nothing
                m_Messages.TryGetValue(pane, s)
                Return s
            End Get
            Set(ByVal value As String)
                m_Messages(pane) = value
                RaiseEvent MessageChanged(pane, value)
            End Set
        End Property

        Public ReadOnly Property ProgressBar() As IStepProgressor Implements IStatusBar.ProgressBar
            Get
                Return m_Progress
            End Get
        End Property

        Public Sub StepProgressBar() Implements IStatusBar.StepProgressBar
            m_Progress.Step()
        End Sub
    End Class

    Public Interface ITrackCancel
        Property CancelOnClick() As Boolean
        Property CheckTime() As Integer
    End Interface

    ''' <summary>A list of objects, index 0 first.</summary>
    Public Class Array
        Implements IArray
        Private ReadOnly m_Items As New List(Of Object)
        Public Sub Add(Optional ByVal unk As Object = Nothing) Implements IArray.Add
            m_Items.Add(unk)
        End Sub
        Public ReadOnly Property Count() As Object Implements IArray.Count
            Get
                Return m_Items.Count
            End Get
        End Property
        Public Function Element(Optional ByVal index As Object = Nothing) As Object Implements IArray.Element
            Return m_Items(CInt(index))
        End Function
        Public Sub RemoveAll() Implements IArray.RemoveAll
            m_Items.Clear()
        End Sub
    End Class

    ''' <summary>Finds extensions by UID. Only the Spatial Analyst extension is asked for here, and
    ''' its licence is never to be had: its state stays esriESUnavailable.</summary>
    Public Class ExtensionManager
        Implements IExtensionManager, IExtensionManagerAdmin
        Private ReadOnly m_Extensions As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public Sub AddExtension(Optional ByVal extensionCLSID As Object = Nothing, Optional ByVal initializationData As Object = Nothing) Implements IExtensionManagerAdmin.AddExtension
            Dim sId As String = CStr(CType(extensionCLSID, IUID).Value)
            If Not m_Extensions.ContainsKey(sId) Then m_Extensions(sId) = New UnlicensedExtension(sId)
        End Sub
        Public Function FindExtension(Optional ByVal nameOrID As Object = Nothing) As Object Implements IExtensionManager.FindExtension
            Dim ext As Object = Nothing
            ' Only a UID argument works here: a name string fails the cast to IUID and throws
            ' InvalidCastException, whereas ArcObjects' FindExtension also accepts an extension's
            ' name.
            m_Extensions.TryGetValue(CStr(CType(nameOrID, IUID).Value), ext)
            Return ext
        End Function
    End Class

    ''' <summary>An extension whose licence is not available: setting its state changes nothing.</summary>
    Public Class UnlicensedExtension
        Implements IExtension, IExtensionConfig
        Private ReadOnly m_Name As String
        Public Sub New(ByVal name As String)
            m_Name = name
        End Sub
        Public ReadOnly Property Name() As String Implements IExtension.Name
            Get
                Return m_Name
            End Get
        End Property
        Public Sub Startup(ByRef initializationData As Object) Implements IExtension.Startup
        End Sub
        Public Sub Shutdown() Implements IExtension.Shutdown
        End Sub
        Public ReadOnly Property Description() As String Implements IExtensionConfig.Description
            Get
                Return m_Name
            End Get
        End Property
        Public ReadOnly Property ProductName() As String Implements IExtensionConfig.ProductName
            Get
                Return m_Name
            End Get
        End Property
        Public Property State() As esriExtensionState Implements IExtensionConfig.State
            Get
                Return esriExtensionState.esriESUnavailable
            End Get
            Set(ByVal value As esriExtensionState)
            End Set
        End Property
    End Class

    Public Class PropertySet
        Implements IPropertySet
        Private ReadOnly m_Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public Sub SetProperty(ByVal name As String, ByVal value As Object) Implements IPropertySet.SetProperty
            m_Values(name) = value
        End Sub
        Public Function GetProperty(ByVal name As String) As Object Implements IPropertySet.GetProperty
            Return m_Values(name)
        End Function
        ''' <summary>The names and the values, in the order they were first set.</summary>
        Public Sub GetAllProperties(ByRef names As Object, ByRef values As Object) Implements IPropertySet.GetAllProperties
            names = m_Values.Keys.ToArray()
            values = m_Values.Values.ToArray()
        End Sub
    End Class

    Public Interface IArray
        Sub Add(Optional ByVal unk As Object = Nothing)
        ReadOnly Property Count() As Object
        Function Element(Optional ByVal index As Object = Nothing) As Object
        Sub RemoveAll()
    End Interface

    Public Interface IClone
        ReadOnly Property Clone() As Object
    End Interface

    Public Interface IEnumExtension
    End Interface

    Public Interface IEnumUID
    End Interface

    Public Interface IExtensionManager
        Function FindExtension(Optional ByVal nameOrID As Object = Nothing) As Object
    End Interface

    Public Interface IExtensionManagerAdmin
        Sub AddExtension(Optional ByVal extensionCLSID As Object = Nothing, Optional ByVal initializationData As Object = Nothing)
    End Interface

    Public Interface IName
        ReadOnly Property NameString() As Object
        Function Open() As Object
    End Interface

    Public Interface IObjectFactory
    End Interface

    Public Interface IPropertySet
        Sub SetProperty(ByVal name As String, ByVal value As Object)
        Function GetProperty(ByVal name As String) As Object
        Sub GetAllProperties(ByRef names As Object, ByRef values As Object)
    End Interface

    Public Interface IVariant
    End Interface

    Public Class ArrayClass
        Inherits Array
    End Class

    Public Interface IVariantArray
        Sub Add(Optional ByVal element As Object = Nothing)
    End Interface

    Public Class PropertySetClass
        Inherits PropertySet
    End Class

    Public Interface ISet
        Sub Add(Optional ByVal unk As Object = Nothing)
    End Interface

    ''' <summary>A set of objects.</summary>
    Public Class [Set]
        Implements ISet
        Private ReadOnly m_Items As New List(Of Object)
        Public Sub Add(Optional ByVal unk As Object = Nothing) Implements ISet.Add
            If Not m_Items.Contains(unk) Then m_Items.Add(unk)
        End Sub
    End Class

    Public Class VarArray
    End Class

End Namespace
