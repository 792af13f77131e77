' Holds the settings of one vehicle definition: its design type, three usage flags, its lane
' location and straddle values, its axle and uniform length-effect tables, and its
' center-of-gravity heights. The constructor calls Initialize to set the scalar defaults, and
' ReadXML then overwrites them from an XElement. ReadXML walks the element's children and hands
' each recognized group to a private reader. Each reader loops over its own children and writes
' the backing fields directly, skipping names it does not know, so any value missing from the XML
' keeps its earlier value. The four length-effect lists are never created by Initialize, so they
' stay Nothing until a setter assigns them or ReadXML meets axleData or uniformData.
Imports System.Xml.XPath
Imports System.Xml.Linq

Public Class VehicleSettings

    'properties

    Private _DesignType As VehicleDesignType


    ''' <summary>
    ''' Usage flags. Initialize sets all three to True, and ReadXMLUsage reads them from the
    ''' children of the usage element.
    ''' </summary>
    Private _UsageLaneNegativeMomentsAtSupports As Boolean
    Private _UsageInteriorVerticalSupportForces As Boolean
    Private _UsageAllOther As Boolean

    ''' <summary>
    ''' Lane placement values. Initialize sets them to 0 or False, and ReadXMLLocation fills them
    ''' from the location element.
    ''' </summary>
    Private _LaneExteriorEdge As Double
    Private _LaneInteriorEdge As Double
    Private _AppliesToStraddleLanesOnly As Boolean
    Private _StraddleReductionFactor As Double
    Private _RemainsFullyInLane As Boolean

    ''' <summary>
    ''' The two axle lists are appended independently of each other. They line up index by index
    ''' only when every data row in the XML has both a spanLength and a scaleFactor.
    ''' </summary>
    Private _AxleLengthEffect As VehicleAxleLengthEffectType
    Private _AxleLengthEffectSpanLengths As List(Of Double)
    Private _AxleLengthEffectScaleFactors As List(Of Double)

    ''' <summary>
    ''' The uniform lists follow the same pairing rule as the axle lists, keyed on loadedLength
    ''' instead of spanLength.
    ''' </summary>
    Private _UniformLengthEffect As VehicleUniformLengthEffectType
    Private _UniformLengthEffectLoadedLength As List(Of Double)
    Private _UniformLengthEffectScaleFactor As List(Of Double)

    ''' <summary>
    ''' Center-of-gravity heights. They default to 0 and are read from the centerOfGravity element.
    ''' </summary>
    Private _HeightAxleLoads As Double
    Private _HeightUniformLoads As Double

    ''' <summary>
    ''' Routes construction through Initialize so that the defaults are set in one place.
    ''' </summary>
    Sub New() 'constructor
        Initialize()
    End Sub

    ''' <summary>
    ''' Resets only the scalar fields and leaves the four lists untouched. If it is called on an
    ''' instance that has already read XML, the table data is kept, and a later ReadXML appends to
    ''' it.
    ''' </summary>
    Sub Initialize()

        ' VehicleLive is also the fallback that ReadXML uses for unrecognized designType text, so
        ' a bad value and a missing value give the same result.
        _DesignType = VehicleDesignType.VehicleLive

        _UsageLaneNegativeMomentsAtSupports = True
        _UsageInteriorVerticalSupportForces = True
        _UsageAllOther = True

        _LaneExteriorEdge = 0
        _LaneInteriorEdge = 0
        _AppliesToStraddleLanesOnly = False
        _StraddleReductionFactor = 0
        _RemainsFullyInLane = False

        _AxleLengthEffect = VehicleAxleLengthEffectType.None
        _UniformLengthEffect = VehicleUniformLengthEffectType.None

        _HeightAxleLoads = 0
        _HeightUniformLoads = 0

    End Sub


    Property DesignType As VehicleDesignType
        Get
            Return _DesignType
        End Get
        Set(value As VehicleDesignType)
            _DesignType = value
        End Set
    End Property


    Property UsageLaneNegativeMomentsAtSupports As Boolean
        Get
            Return _UsageLaneNegativeMomentsAtSupports
        End Get
        Set(value As Boolean)
            _UsageLaneNegativeMomentsAtSupports = value
        End Set
    End Property

    Property UsageInteriorVerticalSupportForces As Boolean
        Get
            Return _UsageInteriorVerticalSupportForces
        End Get
        Set(value As Boolean)
            _UsageInteriorVerticalSupportForces = value
        End Set
    End Property

    Property UsageAllOther As Boolean
        Get
            Return _UsageAllOther
        End Get
        Set(value As Boolean)
            _UsageAllOther = value
        End Set
    End Property

    Property LaneExteriorEdge As Double
        Get
            Return _LaneExteriorEdge
        End Get
        Set(value As Double)
            _LaneExteriorEdge = value
        End Set
    End Property

    Property LaneInteriorEdge As Double
        Get
            Return _LaneInteriorEdge
        End Get
        Set(value As Double)
            _LaneInteriorEdge = value
        End Set
    End Property

    Property AppliesToStraddleLanesOnly As Boolean
        Get
            Return _AppliesToStraddleLanesOnly
        End Get
        Set(value As Boolean)
            _AppliesToStraddleLanesOnly = value
        End Set
    End Property

    Property StraddleReductionFactor As Double
        Get
            Return _StraddleReductionFactor
        End Get
        Set(value As Double)
            _StraddleReductionFactor = value
        End Set
    End Property


    Property RemainsFullyInLane As Boolean
        Get
            Return _RemainsFullyInLane
        End Get
        Set(value As Boolean)
            _RemainsFullyInLane = value
        End Set
    End Property

    Property AxleLengthEffect As VehicleAxleLengthEffectType
        Get
            Return _AxleLengthEffect
        End Get
        Set(value As VehicleAxleLengthEffectType)
            _AxleLengthEffect = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the stored list itself and not a copy, so a caller's edits change this instance. The
    ''' value is Nothing until it is set or read from axleData.
    ''' </summary>
    Property AxleLengthEffectSpanLengths As List(Of Double)
        Get
            Return _AxleLengthEffectSpanLengths
        End Get
        Set(value As List(Of Double))
            ' Accepts any list, including Nothing. If either axle list is Nothing when axleData is
            ' next read, both lists are replaced with new empty ones, which discards the other
            ' list's contents.
            _AxleLengthEffectSpanLengths = value
        End Set
    End Property

    Property AxleLengthEffectScaleFactors As List(Of Double)
        Get
            Return _AxleLengthEffectScaleFactors
        End Get
        Set(value As List(Of Double))
            _AxleLengthEffectScaleFactors = value
        End Set
    End Property

    Property UniformLengthEffect As VehicleUniformLengthEffectType
        Get
            Return _UniformLengthEffect
        End Get
        Set(value As VehicleUniformLengthEffectType)
            _UniformLengthEffect = value
        End Set
    End Property

    Property UniformLengthEffectLoadedLength As List(Of Double)
        Get
            Return _UniformLengthEffectLoadedLength
        End Get
        Set(value As List(Of Double))
            _UniformLengthEffectLoadedLength = value
        End Set
    End Property

    Property UniformLengthEffectScaleFactor As List(Of Double)
        Get
            Return _UniformLengthEffectScaleFactor
        End Get
        Set(value As List(Of Double))
            _UniformLengthEffectScaleFactor = value
        End Set
    End Property

    Property HeightAxleLoads As Double
        Get
            Return _HeightAxleLoads
        End Get
        Set(value As Double)
            _HeightAxleLoads = value
        End Set
    End Property

    Property HeightUniformLoads As Double

        Get
            Return _HeightUniformLoads
        End Get
        Set(value As Double)
            _HeightUniformLoads = value
        End Set

    End Property


    ''' <summary>
    ''' Each child is matched by its full XName, namespace included, so a child whose namespace
    ''' differs from XMLHelper.XMLNamespace matches no case and is ignored. The children are handled
    ''' in document order, so a repeated element overwrites scalars read earlier and appends again
    ''' to the lists.
    ''' </summary>
    Friend Sub ReadXML(ByVal element As XElement)

        Dim ns As XNamespace = XMLHelper.XMLNamespace

        For Each subElement In element.Elements

            Select Case subElement.Name

                Case ns + "designType"
                    ' The text is mapped by exact comparison with the listed labels. For example,
                    ' "Euro Load Model 2" gives EuroLoadModel2, while any text that is not listed
                    ' falls through to VehicleLive.
                    Select Case subElement.Value
                        Case "Vehicle Live"
                            _DesignType = VehicleDesignType.VehicleLive
                        Case "Permit Vehicle Live"
                            _DesignType = VehicleDesignType.PermitVehicleLive
                        Case "Vehicle Fatigue"
                            _DesignType = VehicleDesignType.VehicleFatigue
                        Case "Permit Vehicle Fatigue"
                            _DesignType = VehicleDesignType.PermitVehicleFatigue
                        Case "Vehicle Deflection"
                            _DesignType = VehicleDesignType.VehicleDeflection
                        Case "Euro Load Model 1 Characteristic"
                            _DesignType = VehicleDesignType.EuroLoadModel1Characteristic
                        Case "Euro Load Model 1 Frequent"
                            _DesignType = VehicleDesignType.EuroLoadModel1Frequent
                        Case "Euro Load Model 2"
                            _DesignType = VehicleDesignType.EuroLoadModel2
                        Case "Euro Load Model 3"
                            _DesignType = VehicleDesignType.EuroLoadModel3
                        Case "Euro Load Model 4"
                            _DesignType = VehicleDesignType.EuroLoadModel4
                        Case "Impact"
                            _DesignType = VehicleDesignType.Impact
                        Case "Centrifugal"
                            _DesignType = VehicleDesignType.Centrifugal
                        Case "Braking"
                            _DesignType = VehicleDesignType.Braking
                        Case "Pedestrian Live"
                            _DesignType = VehicleDesignType.PedestrianLive
                        Case "Other"
                            _DesignType = VehicleDesignType.Other
                        Case Else
                            _DesignType = VehicleDesignType.VehicleLive
                    End Select


                ' The whole usage element is passed so that ReadXMLUsage can walk its children.
                Case ns + "usage"
                    ReadXMLUsage(subElement)

                Case ns + "location"
                    ReadXMLLocation(subElement)

                ' The lengthEffects element carries both the selection of effect types and the
                ' nested data tables.
                Case ns + "lengthEffects"
                    ReadXMLLengthEffects(subElement)

                Case ns + "centerOfGravity"
                    ReadXMLCenterOfGravity(subElement)

            End Select

        Next

    End Sub

    ''' <summary>
    ''' Reads the three usage flags from the children of the usage element. Children that are absent
    ''' leave their flags unchanged.
    ''' </summary>
    Private Sub ReadXMLUsage(ByVal element As XElement)

        Dim ns As XNamespace = XMLHelper.XMLNamespace

        For Each subElement In element.Elements

            Select Case subElement.Name

                Case ns + "laneNegativeMomentsAtSupport"
                    ' CType from String to Boolean accepts "True" or "False" and numeric text. Any
                    ' other text throws InvalidCastException out of ReadXML, and the fields read
                    ' before that point stay changed.
                    _UsageLaneNegativeMomentsAtSupports = CType(subElement.Value, Boolean)

                Case ns + "interiorVerticalSupportForces"
                    _UsageInteriorVerticalSupportForces = CType(subElement.Value, Boolean)

                Case ns + "allOther"
                    _UsageAllOther = CType(subElement.Value, Boolean)

            End Select

        Next

    End Sub

    ''' <summary>
    ''' Reads the lane edges and straddle settings. The numbers go through
    ''' XMLHelper.ConvertStringToDouble and the flags go through the same Boolean conversion as in
    ''' ReadXMLUsage.
    ''' </summary>
    Private Sub ReadXMLLocation(ByVal element As XElement)

        Dim ns As XNamespace = XMLHelper.XMLNamespace

        For Each subElement In element.Elements

            Select Case subElement.Name

                Case ns + "exteriorEdge"
                    _LaneExteriorEdge = XMLHelper.ConvertStringToDouble(subElement.Value)

                Case ns + "interiorEdge"
                    _LaneInteriorEdge = XMLHelper.ConvertStringToDouble(subElement.Value)

                Case ns + "remainsFullyInLane"
                    _RemainsFullyInLane = CType(subElement.Value, Boolean)

                Case ns + "appliesToStraddleLanesOnly"
                    _AppliesToStraddleLanesOnly = CType(subElement.Value, Boolean)

                Case ns + "straddleReductionFactor"
                    _StraddleReductionFactor = XMLHelper.ConvertStringToDouble(subElement.Value)

            End Select

        Next

    End Sub

    ''' <summary>
    ''' Picks the axle and uniform effect types and forwards the data elements. Each child is
    ''' handled on its own, so the order of axle and axleData in the XML does not matter.
    ''' </summary>
    Private Sub ReadXMLLengthEffects(ByVal element As XElement)

        Dim ns As XNamespace = XMLHelper.XMLNamespace

        For Each subElement In element.Elements

            Select Case subElement.Name

                Case ns + "axle"
                    ' Labels that are not recognized map to None, which matches the default set by
                    ' Initialize.
                    Select Case subElement.Value
                        Case "None"
                            _AxleLengthEffect = VehicleAxleLengthEffectType.None
                        Case "AASHTO Impact"
                            _AxleLengthEffect = VehicleAxleLengthEffectType.AASHTOImpact
                        Case "JTG-D62"
                            _AxleLengthEffect = VehicleAxleLengthEffectType.JTGD62
                        Case "User"
                            _AxleLengthEffect = VehicleAxleLengthEffectType.User
                        Case Else
                            _AxleLengthEffect = VehicleAxleLengthEffectType.None
                    End Select

                ' The element is passed as it is, so ReadXMLLengthEffectsData can choose the axle
                ' or uniform lists from the element's own name.
                Case ns + "axleData"
                    ReadXMLLengthEffectsData(subElement)


                Case ns + "uniform"
                    Select Case subElement.Value
                        Case "None"
                            _UniformLengthEffect = VehicleUniformLengthEffectType.None
                        Case "AASHTO Impact"
                            _UniformLengthEffect = VehicleUniformLengthEffectType.AASHTOImpact
                        Case "BD 37/01"
                            _UniformLengthEffect = VehicleUniformLengthEffectType.BD3701
                        Case "User"
                            _UniformLengthEffect = VehicleUniformLengthEffectType.User
                        Case Else
                            _UniformLengthEffect = VehicleUniformLengthEffectType.None
                    End Select

                Case ns + "uniformData"
                    ReadXMLLengthEffectsData(subElement)

            End Select

        Next

    End Sub

    ''' <summary>
    ''' Chooses the target lists from the name of the element passed in. It expects two levels of
    ''' nesting: data element, then row elements with any name, then spanLength or loadedLength and
    ''' scaleFactor leaves. Leaves with other names are skipped.
    ''' </summary>
    Private Sub ReadXMLLengthEffectsData(ByVal element As XElement)

        Dim ns As XNamespace = XMLHelper.XMLNamespace

        Select Case element.Name

            ' A new pair of lists is created only if one of them is Nothing. Otherwise rows are
            ' appended, so reading the same axleData twice with two rows leaves four entries in
            ' each list.
            Case ns + "axleData"
                'make sure list is initialized
                If _AxleLengthEffectSpanLengths Is Nothing OrElse _
                    _AxleLengthEffectScaleFactors Is Nothing Then
                    _AxleLengthEffectSpanLengths = New List(Of Double)
                    _AxleLengthEffectScaleFactors = New List(Of Double)
                End If
                ' The outer loop visits each row without checking its name, and the inner loop
                ' reads that row's leaf values.
                For Each subElement In element.Elements
                    For Each el In subElement.Elements
                        Select Case el.Name
                            Case ns + "spanLength"
                                ' Worked example: rows (10, 1.2) and (20, 1.1) give span lengths
                                ' [10, 20] and scale factors [1.2, 1.1]. If the first row has no
                                ' scaleFactor, 1.1 ends up at index 0, paired with span 10.
                                _AxleLengthEffectSpanLengths.Add(XMLHelper.ConvertStringToDouble(el.Value))
                            Case ns + "scaleFactor"
                                _AxleLengthEffectScaleFactors.Add(XMLHelper.ConvertStringToDouble(el.Value))
                        End Select
                    Next

                Next


            ' Same handling as axleData: both lists are created only when one is Nothing, and are
            ' otherwise appended to, with the same pairing rule.
            Case ns + "uniformData"
                'make sure list is initialized
                If _UniformLengthEffectLoadedLength Is Nothing OrElse _
                    _UniformLengthEffectScaleFactor Is Nothing Then
                    _UniformLengthEffectLoadedLength = New List(Of Double)
                    _UniformLengthEffectScaleFactor = New List(Of Double)
                End If

                For Each subElement In element.Elements
                    For Each el In subElement.Elements
                        Select Case el.Name
                            Case ns + "loadedLength"
                                _UniformLengthEffectLoadedLength.Add(XMLHelper.ConvertStringToDouble(el.Value))
                            Case ns + "scaleFactor"
                                _UniformLengthEffectScaleFactor.Add(XMLHelper.ConvertStringToDouble(el.Value))
                        End Select
                    Next
                Next

        End Select

    End Sub

    ''' <summary>
    ''' Reads the two center-of-gravity heights. Any height that is absent keeps its earlier value,
    ''' which is 0 after Initialize.
    ''' </summary>
    Private Sub ReadXMLCenterOfGravity(ByVal element As XElement)

        Dim ns As XNamespace = XMLHelper.XMLNamespace

        For Each subElement In element.Elements

            Select Case subElement.Name

                Case ns + "heightAxleLoads"
                    _HeightAxleLoads = XMLHelper.ConvertStringToDouble(subElement.Value)

                Case ns + "heightUniformLoads"
                    _HeightUniformLoads = XMLHelper.ConvertStringToDouble(subElement.Value)

            End Select

        Next


    End Sub


End Class
