' Shows the spatial reference of the DEM raster and lets the user confirm its horizontal and
' vertical units, turning the raster cell size into metres and the cell area into hectares. On
' load it reads the cell size, the XY unit factor and the stored Z factor from the main form's DEM
' and from gxdic, preselects the matching combo entries, and then checks that the DEM uses a
' projected coordinate system. Changing the XY combo recomputes the shown cell size and area, and
' changing the Z combo writes the Z factor back into gxdic. OK and Cancel both hide this form and
' show frmMainForm again, and only OK sets IsMapInfoDirty. A VB6-style shared default instance
' lets callers reuse one form object.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class frmMapInfo
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Shared default instance, created on demand by DefInstance and registered by the constructor.
    ''' </summary>
    Private Shared m_vb6FormDefInstance As frmMapInfo
    ''' <summary>
    ''' Set only while DefInstance is constructing a form, so the constructor knows to register that
    ''' new form as the default instance.
    ''' </summary>
    Private Shared m_InitializingDefInstance As Boolean
    'ESRI Spatial Reference Values
    Private m_pApp As IApplication
    Private m_pSR As ISpatialReference
    Private m_pPCS As IProjectedCoordinateSystem
    Private m_pGCS As IGeographicCoordinateSystem
    ''' <summary>
    ''' Raster cell size in the layer's own map units, before any unit conversion.
    ''' </summary>
    Private m_dblCellsize As Double
    ''' <summary>
    ''' Metres per map unit, as picked in cboXYUnit; 0 means the unit could not be found, and
    ''' setXYunitCombo then sets bUndefined.
    ''' </summary>
    Private m_dblXYUnit As Double
    Private m_dblZUnit As Double
    ''' <summary>
    ''' Cell area in hectares, because the side length in metres is squared and divided by 10000.
    ''' </summary>
    Private m_dblCellArea As Double
    ''' <summary>
    ''' Shared by setXYunitCombo and setZunitCombo. The Z call runs second on load, so its result
    ''' replaces the XY one.
    ''' </summary>
    Private bUndefined As Boolean
    Private IsMapInfoDirty As Boolean
    Public Sub New()
        MyBase.New()
        ' A form built by DefInstance registers itself because of the initializing flag. Any other
        ' instance registers only if this form type holds the assembly entry point. An exception
        ' from that check, for example when the assembly has no entry point, is swallowed, and the
        ' form then stays unregistered.
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    'For the start-up form, the first instance created is the default instance.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    Public Shared Property DefInstance() As frmMapInfo
        Get
            ' A closed form is disposed, so a new one is built instead of handing back the dead
            ' object.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmMapInfo()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmMapInfo)
            m_vb6FormDefInstance = Value
        End Set
    End Property
    ''' <summary>
    ''' Optional, because frmMapInfo_Load falls back to frmMainForm.App when no application was
    ''' given here.
    ''' </summary>
    Public Sub init(ByRef pApp As IApplication)
        m_pApp = pApp
    End Sub
    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
        frmMainForm.Show()
    End Sub
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        On Error GoTo ErrHandler

        ' The check joins the two boxes with And, so the form closes if at least one unit box has
        ' text; it stays open only when both are empty.
        If cboXYUnit.Text = "" And cboZUnit.Text = "" Then
            MsgBox("Select Units.", MsgBoxStyle.Exclamation, "ArcSWAT")
            Exit Sub
        End If

        Me.Hide()
        Call frmMainForm.Show()
        ' Only OK sets this flag; Cancel hides the form and leaves it as it was.
        IsMapInfoDirty = True
        Exit Sub

ErrHandler:
        ErrHandler(Err.Number, Err.Description, "Property", "cmdOk_Click", gxerl)

    End Sub
    Private Sub setSpatialReference()
        On Error GoTo Errorhandler
        Dim pDoc As IMxDocument
        Dim pMap As IMap
        Dim pActiveView As IActiveView
        Dim pEnv As IEnvelope

        ' Needs m_pApp, which init or frmMapInfo_Load sets beforehand.
        pDoc = m_pApp.Document
        pMap = pDoc.FocusMap
        pActiveView = pDoc.ActiveView

        'Make sure layers are loaded
        pActiveView.Refresh()

        ' Replaces the spatial reference that frmMapInfo_Load read from the dataset. If
        ' frmMainForm.SourceDemRasterLayer is Nothing, this line raises an error and the handler
        ' at the end shows its message.
        m_pSR = lyr_SpatRef(frmMainForm.SourceDemRasterLayer)

        'get extent of raster layer to determine if projection is defined
        pEnv = frmMainForm.SourceDemRasterLayer.AreaOfInterest
        If m_pSR Is Nothing Then
            MsgBox("Projection needs to be defined", MsgBoxStyle.Exclamation, "ArcSWAT")
            Exit Sub
        ElseIf TypeOf m_pSR Is IProjectedCoordinateSystem Then
            ' Sets the XY domain to the raster's area of interest. The PCS and its GCS are then
            ' cached for later use, and only this branch fills m_pPCS and m_pGCS.
            m_pSR.SetDomain((pEnv.XMin), (pEnv.XMax), (pEnv.YMin), (pEnv.YMax))
            m_pPCS = m_pSR
            m_pGCS = m_pPCS.GeographicCoordinateSystem
        ElseIf TypeOf m_pSR Is IGeographicCoordinateSystem Then
            MsgBox("Projection is not defined", MsgBoxStyle.Exclamation, "ArcSWAT")
            Exit Sub
        ElseIf TypeOf m_pSR Is IUnknownCoordinateSystem Then
            MsgBox("Unknown coordinate system: Projection is not defined", MsgBoxStyle.Exclamation, "ArcSWAT")
            Exit Sub
        End If

        ' Reached for a projected reference, and also for any type that none of the branches above
        ' match. The list is cleared so later SpatialRefInfo output starts empty.
        lstGetInfoList.Items.Clear()
        pDoc = Nothing
        pMap = Nothing
        Exit Sub

Errorhandler:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Error Number: " & Err.Number)
    End Sub
    Private Sub cboXYUnit_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboXYUnit.TextChanged
        Dim dblUnit As Double
        ' When the unit was found on load, the combo is locked so the user cannot override it.
        ' When the unit was undefined, the combo stays enabled for a manual choice.
        If bUndefined = False Then
            cboXYUnit.Enabled = False
        Else
            If bUndefined = True Then bUndefined = True
        End If

        ' Each index maps to metres per unit, in the order of the combo items. Index -1 or an
        ' unlisted item exits and keeps the earlier factor.
        If cboXYUnit.SelectedIndex = 0 Then
            dblUnit = 1
        ElseIf cboXYUnit.SelectedIndex = 1 Then
            dblUnit = 0.3048
        ElseIf cboXYUnit.SelectedIndex = 2 Then
            dblUnit = 0.9144 'yard
        ElseIf cboXYUnit.SelectedIndex = 3 Then
            dblUnit = 1000
        ElseIf cboXYUnit.SelectedIndex = 4 Then
            dblUnit = 1609.344 'mile
        ElseIf cboXYUnit.SelectedIndex = 5 Then
            dblUnit = 111194.874 'degree
        ElseIf cboXYUnit.SelectedIndex = 6 Then
            dblUnit = 111194.874 'degree-min
        Else
            Exit Sub
        End If

        m_dblXYUnit = dblUnit

        'Cell Size
        txtCellsize.Text = CStr(m_dblCellsize * m_dblXYUnit)
        ' Example: a cell size of 30 with feet selected gives 30 × 0.3048 = 9.144 m, and 9.144² /
        ' 10000 ≈ 0.00836 ha.
        m_dblCellArea = (m_dblCellsize * m_dblXYUnit) ^ 2 / 10000
        txtCellArea.Text = CStr(m_dblCellArea)

    End Sub
    Private Sub cboXYUnit_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboXYUnit.SelectedIndexChanged
        On Error GoTo Errorhandler
        ' The handler is also wired to TextChanged, so one change may run it twice. It only
        ' recomputes the same values, so the second run changes nothing.
        Call cboXYUnit_TextChanged(cboXYUnit, New System.EventArgs())
        Exit Sub

Errorhandler:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Error Number: " & Err.Number)

    End Sub
    Private Sub cboZUnit_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboZUnit.SelectedIndexChanged
        On Error GoTo Errorhandler
        Call cboZUnit_TextChanged(cboZUnit, New System.EventArgs())
        Exit Sub

Errorhandler:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Error Number: " & Err.Number)
    End Sub
    Private Sub cboZUnit_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboZUnit.TextChanged

        Dim dblUnit As Double
        ' Maps the combo index to metres per Z unit. Any other index, including -1 when nothing is
        ' selected, leaves dblUnit at 0, and that 0 is stored and persisted.
        If cboZUnit.SelectedIndex = 0 Then
            dblUnit = 1
        ElseIf cboZUnit.SelectedIndex = 1 Then
            dblUnit = 0.3048 'feet
        ElseIf cboZUnit.SelectedIndex = 2 Then
            dblUnit = 0.01 'centimeter
        ElseIf cboZUnit.SelectedIndex = 3 Then
            dblUnit = 0.0254 'inch
        ElseIf cboZUnit.SelectedIndex = 4 Then
            dblUnit = 0.9144 'yard
        End If

        m_dblZUnit = dblUnit
        ' Writes the factor into gxdic under ePST_propZfactor, the same key frmMapInfo_Load reads,
        ' so the choice is used the next time the form loads.
        Call persistvar(gxdic, mxePST.ePST_propZfactor, m_dblZUnit)
    End Sub
    Private Sub frmMapInfo_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        ' Keeps the form above other windows each time it is activated.
        Me.TopMost = True
    End Sub
    Private Sub frmMapInfo_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        On Error GoTo Errorhandler
        Dim pDoc As IMxDocument
        Dim pMap As IMap

        If m_pApp Is Nothing Then
            m_pApp = frmMainForm.App
        End If

        pDoc = m_pApp.Document
        pMap = pDoc.FocusMap

        ' Without a DEM layer the combos stay as they are, and setSpatialReference below then
        ' fails on the missing layer and reports it.
        If Not frmMainForm.SourceDemRasterLayer Is Nothing Then
            Dim pGeoDataset As IGeoDataset
            pGeoDataset = frmMainForm.SourceDemRasterLayer

            m_dblCellsize = ras_cellSize(frmMainForm.SourceDEMGDS)
            m_dblXYUnit = unit_XYFactor(frmMainForm.SourceDemRasterLayer)
            m_dblZUnit = gxdic.Item(mxePST.ePST_propZfactor)
            m_pSR = pGeoDataset.SpatialReference
            ' Setting the combo text raises TextChanged. For XY this recomputes the cell size and
            ' area and may lock the combo. For Z it persists the factor again.
            setXYunitCombo()
            setZunitCombo()
        End If

        Call setSpatialReference()
        Exit Sub

Errorhandler:
        ErrHandler(Err.Number, Err.Description, "Property", "Form_Load")
    End Sub
    Public Sub setXYunitCombo()
        Dim i As Short

        ' A factor of 0 means the unit is unknown. The combo is left untouched and bUndefined
        ' stays True, so the user can pick the unit.
        If m_dblXYUnit = 0 Then
            bUndefined = True
            Exit Sub
        Else
            bUndefined = False
        End If

        ' The match uses truncation to tolerate small floating differences. 0.3048 × 100 = 30.48
        ' gives 30, so feet is index 1; 0.9144 gives 91, so yards is index 2; 1609.344 gives 1609,
        ' so miles is index 4. The degree factors are not tested here, so they end up in the
        ' message branch.
        If m_dblXYUnit = 1 Then
            i = 0
        ElseIf Int(m_dblXYUnit * 100) = 30 Then
            i = 1
        ElseIf Int(m_dblXYUnit * 100) = 91 Then
            i = 2
        ElseIf m_dblXYUnit = 1000 Then
            i = 3
        ElseIf Int(m_dblXYUnit) = 1609 Then
            i = 4
        Else
            ' i still holds its default of 0, so after this message the first item is selected.
            MsgBox("unknown unit=" & m_dblXYUnit, MsgBoxStyle.Exclamation, "ArcSWAT")
        End If

        cboXYUnit.Text = VB6.GetItemString(cboXYUnit, i)
    End Sub
    Public Sub setZunitCombo()
        Dim i As Short

        If m_dblZUnit = 0 Then
            bUndefined = True
            Exit Sub
        Else
            bUndefined = False
        End If

        ' Same truncation approach as the XY combo: 0.0254 × 1000 = 25.4 gives 25, so inches is
        ' index 3, and centimetres match exactly at 0.01. An unmatched factor shows a message and
        ' falls back to item 0.
        If m_dblZUnit = 1 Then
            i = 0
        ElseIf Int(m_dblZUnit * 100) = 30 Then
            i = 1
        ElseIf m_dblZUnit = 0.01 Then
            i = 2
        ElseIf Int(m_dblZUnit * 1000) = 25 Then
            i = 3
        ElseIf Int(m_dblZUnit * 100) = 91 Then
            i = 4
        Else
            MsgBox("unknown unit=" & m_dblZUnit, MsgBoxStyle.Exclamation, "ArcSWAT")
        End If

        cboZUnit.Text = VB6.GetItemString(cboZUnit, i)
    End Sub
    Private Sub frmMapInfo_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed

    End Sub
    ''' <summary>
    ''' Appends a readable dump of the reference to lstGetInfoList without clearing it first. The
    ''' lines depend on whether the reference is geographic, projected or unknown, followed by the
    ''' XY, Z and M precision settings that the reference has.
    ''' </summary>
    Public Sub SpatialRefInfo(ByRef pSpatialReference As ISpatialReference)
        On Error GoTo Errorhandler
        Dim XOffset As Double
        Dim YOffset As Double
        Dim ZOffset As Double
        Dim MOffset As Double
        Dim XYUnits As Double
        Dim ZUnits As Double
        Dim MUnits As Double
        Dim XMin As Double
        Dim XMax As Double
        Dim YMin As Double
        Dim YMax As Double
        Dim ZMin As Double
        Dim ZMax As Double
        Dim MMin As Double
        Dim MMax As Double
        ' Sixteen slots are filled by GetParameters. Slots it leaves empty are skipped in the loop
        ' below.
        Dim pParameters(15) As IParameter

        'spatial reference name
        lstGetInfoList.Items.Add("Spatial Reference Name: " & pSpatialReference.Name)

        If TypeOf pSpatialReference Is IGeographicCoordinateSystem Then 'geographic
            Dim pGCS As IGeographicCoordinateSystem
            pGCS = pSpatialReference
            lstGetInfoList.Items.Add("Type: Geographic Coordinate System")

            'unit
            lstGetInfoList.Items.Add("Unit: " & pGCS.CoordinateUnit.Name)

            'datum
            lstGetInfoList.Items.Add("Datum ")
            lstGetInfoList.Items.Add("     Name: " & pGCS.Datum.Name)

            'spheroid
            lstGetInfoList.Items.Add("     Spheroid ")
            lstGetInfoList.Items.Add("          Name: " & pGCS.Datum.Spheroid.Name)
            lstGetInfoList.Items.Add("          Flattening: " & pGCS.Datum.Spheroid.Flattening)
            lstGetInfoList.Items.Add("          SimiMajorAxis: " & pGCS.Datum.Spheroid.SemiMajorAxis)
            lstGetInfoList.Items.Add("          SimiMinorAxis0: " & pGCS.Datum.Spheroid.SemiMinorAxis)

            'prime meridian
            lstGetInfoList.Items.Add("Prime Meridian: ")
            lstGetInfoList.Items.Add("     Name: " & pGCS.PrimeMeridian.Name)
            lstGetInfoList.Items.Add("     Longitude: " & pGCS.PrimeMeridian.Longitude)
            lstGetInfoList.Items.Add("     Factory Code: " & pGCS.PrimeMeridian.FactoryCode)
        End If

        If TypeOf pSpatialReference Is IProjectedCoordinateSystem Then
            Dim pPCS As IProjectedCoordinateSystem4GEN
            ' Viewed through the GEN interface, which also exposes FalseEasting, FalseNorthing and
            ' GetParameters.
            pPCS = pSpatialReference
            lstGetInfoList.Items.Add("Type: Projected Coordinate System")

            'Unit
            lstGetInfoList.Items.Add("CoordinateUnit: ")
            lstGetInfoList.Items.Add("     Name: " & pPCS.CoordinateUnit.Name)
            lstGetInfoList.Items.Add("     Factor: " & pPCS.CoordinateUnit.ConversionFactor)
            lstGetInfoList.Items.Add("Factory Code: " & pPCS.FactoryCode)

            'Projection
            lstGetInfoList.Items.Add("Projection: ")
            lstGetInfoList.Items.Add("     Name: " & pPCS.Projection.Name)
            lstGetInfoList.Items.Add("     Classification: " & pPCS.Projection.Classification)
            lstGetInfoList.Items.Add("     Factory Code: " & pPCS.Projection.FactoryCode)
            lstGetInfoList.Items.Add("Factory Code: " & pPCS.FactoryCode)
            lstGetInfoList.Items.Add("False Easting: " & pPCS.FalseEasting)
            lstGetInfoList.Items.Add("False Northing: " & pPCS.FalseNorthing)

            lstGetInfoList.Items.Add("Geographic Coordinate System: ")
            lstGetInfoList.Items.Add("     Name: " & pPCS.GeographicCoordinateSystem.Name)

            pPCS.GetParameters(pParameters)
            lstGetInfoList.Items.Add("Default Parameters")
            ' An empty parameter slot raises an error on .Name. Resume Next drops that whole Add,
            ' so only real parameters are listed, and the normal handler is restored right after
            ' the loop.
            On Error Resume Next
            For i = 0 To 15
                lstGetInfoList.Items.Add("    " & pParameters(i).Name & ": " & pParameters(i).Value)
            Next
            On Error GoTo Errorhandler
        End If

        If TypeOf pSpatialReference Is IUnknownCoordinateSystem Then
            Dim pUCS As IUnknownCoordinateSystem
            pUCS = pSpatialReference

            lstGetInfoList.Items.Add("Type: Unknown Coordinate System")
            lstGetInfoList.Items.Add("Unit: Unknown")
        ElseIf Not (TypeOf pSpatialReference Is IGeographicCoordinateSystem) And Not (TypeOf pSpatialReference Is IProjectedCoordinateSystem) Then
            lstGetInfoList.Items.Add("Nonsense")
        End If

        'Get Precision parameters
        'XY Domain
        If pSpatialReference.HasXYPrecision() = True Then
            pSpatialReference.GetFalseOriginAndUnits(XOffset, YOffset, XYUnits)
            pSpatialReference.GetDomain(XMin, XMax, YMin, YMax)
            lstGetInfoList.Items.Add("X Offset: " & XOffset)
            lstGetInfoList.Items.Add("Y Offset: " & YOffset)
            lstGetInfoList.Items.Add("XY Units: " & XYUnits)
            lstGetInfoList.Items.Add("XY Domain")
            lstGetInfoList.Items.Add("    Xmin: " & XMin)
            lstGetInfoList.Items.Add("    Xmax: " & XMax)
            lstGetInfoList.Items.Add("    Ymin: " & YMin)
            lstGetInfoList.Items.Add("    Ymax: " & YMax)
        End If

        'Z Precision
        If pSpatialReference.HasZPrecision = True Then
            pSpatialReference.GetZFalseOriginAndUnits(ZOffset, ZUnits)
            pSpatialReference.GetZDomain(ZMin, ZMax)
            lstGetInfoList.Items.Add("Z Offset: " & ZOffset)
            lstGetInfoList.Items.Add("Z Units: " & ZUnits)
            lstGetInfoList.Items.Add("Z Domain")
            lstGetInfoList.Items.Add("    Zmin: " & ZMin)
            lstGetInfoList.Items.Add("    Zmax: " & ZMax)
        End If

        'M Precision
        If pSpatialReference.HasMPrecision = True Then
            pSpatialReference.GetMFalseOriginAndUnits(MOffset, MUnits)
            pSpatialReference.GetMDomain(MMin, MMax)
            lstGetInfoList.Items.Add("M Offset: " & MOffset)
            lstGetInfoList.Items.Add("M Units: " & MUnits)
            lstGetInfoList.Items.Add("M Domain")
            lstGetInfoList.Items.Add("    Mmin: " & MMin)
            lstGetInfoList.Items.Add("    Mmax: " & MMax)
        End If


        Exit Sub

Errorhandler:
        ' Only shows a message when an error number is actually set.
        If Not Err.Number = 0 Then
            MsgBox(Err.Description & " " & Err.Number, MsgBoxStyle.Exclamation, "ArcSWAT")
        End If
    End Sub
    ''' <summary>
    ''' Projects pEnv into pGGCS, sets fixed bounds of X −7 to 28 and Y 20 to 95, and then projects
    ''' it into the map's spatial reference. Nothing is returned or stored on the form.
    ''' </summary>
    Private Sub ProjectMainMap(ByRef pMap As IMap, ByRef pGGCS As IGeographicCoordinateSystem, ByRef pPCS As IProjectedCoordinateSystem)
        Dim pEnv As IEnvelope
        With pEnv
            .Project(pGGCS)
            .XMin = -7
            .XMax = 28
            .YMin = 20
            .YMax = 95
            .Project(pMap.SpatialReference)
        End With
    End Sub
End Class
