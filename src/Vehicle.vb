' Holds a vehicle's load definition and fills it from XML: a settings object, a list of
' VehicleLoad entries, and flags and factors for superelevation, centrifugal, braking/acceleration
' and nosing effects. ReadXML walks the element's children. It hands settings to the
' VehicleSettings object and splits the loads element three ways: ordinary loads become
' VehicleLoad entries read by ReadXMLLoad, floating-axle data is read by ReadXMLFloatingLoad, and
' effect elements only set fields on this object. Every field starts at a default, and reading
' overwrites only what the XML contains, so absent elements and attributes leave those defaults in
' place.
Imports System.Xml.Linq

Public Class Vehicle : Inherits LibraryItem

#Region " Constructors "

#End Region

#Region " Public Properties "

    ''' <summary>
    ''' Created with the vehicle so ReadXML can read settings into it in place; assigning a
    ''' different object through Settings means later reads fill that object instead.
    ''' </summary>
    Private _Settings As New VehicleSettings
    Private _HorizontalLoadOnly As Boolean = False
    Private _ConsiderCentrifugal As Boolean = False
    Private _ConsiderBrakingAccel As Boolean = False
    ''' <summary>
    ''' The three load scale factors start at 1.0 and change only when the loads element carries
    ''' axleFactor, uniformFactor or floatingFactor.
    ''' </summary>
    Private _AxleLoadScaleFactor As Double = 1.0
    Private _UniformLoadScaleFactor As Double = 1.0
    Private _FloatingLoadScaleFactor As Double = 1.0
    ''' <summary>
    ''' Set only from the doubleLaneMomentNegativeSpan attribute of a floatingAxleLoads element;
    ''' stays False otherwise.
    ''' </summary>
    Private _DoubleFloatingLoadLaneMomentForNegativeSpan As Boolean = False
    ''' <summary>
    ''' Filled by ReadXML, which appends without clearing, so reading twice into the same vehicle
    ''' keeps the earlier loads and adds the new ones after them.
    ''' </summary>
    Private _Loads As New List(Of VehicleLoad)

    Public Property Settings() As VehicleSettings
        Get
            Return _Settings
        End Get
        Set(ByVal value As VehicleSettings)
            _Settings = value
        End Set
    End Property
    ''' <summary>
    ''' Read from the horizontalLoadOnly attribute of the loads element.
    ''' </summary>
    Public Property HorizontalLoadOnly() As Boolean
        Get
            Return Me._HorizontalLoadOnly
        End Get
        Set(ByVal value As Boolean)
            Me._HorizontalLoadOnly = value
        End Set
    End Property
    ''' <summary>
    ''' ReadXML sets this True when a centrifugalLoads element is present and never sets it back to
    ''' False.
    ''' </summary>
    Public Property ConsiderCentrifugal() As Boolean
        Get
            Return Me._ConsiderCentrifugal
        End Get
        Set(ByVal value As Boolean)
            Me._ConsiderCentrifugal = value
        End Set
    End Property
    ''' <summary>
    ''' ReadXML sets this True when a brakingAccelLoads element is present and never sets it back to
    ''' False.
    ''' </summary>
    Public Property ConsiderBrakingAccel() As Boolean
        Get
            Return Me._ConsiderBrakingAccel
        End Get
        Set(ByVal value As Boolean)
            Me._ConsiderBrakingAccel = value
        End Set
    End Property
    Public Property AxleLoadScaleFactor() As Double
        Get
            Return Me._AxleLoadScaleFactor
        End Get
        Set(ByVal value As Double)
            Me._AxleLoadScaleFactor = value
        End Set
    End Property
    Public Property UniformLoadScaleFactor() As Double
        Get
            Return Me._UniformLoadScaleFactor
        End Get
        Set(ByVal value As Double)
            Me._UniformLoadScaleFactor = value
        End Set
    End Property
    Public Property FloatingLoadScaleFactor() As Double
        Get
            Return Me._FloatingLoadScaleFactor
        End Get
        Set(ByVal value As Double)
            Me._FloatingLoadScaleFactor = value
        End Set
    End Property
    Public Property DoubleFloatingLoadLaneMomentForNegativeSpan() As Boolean
        Get
            Return Me._DoubleFloatingLoadLaneMomentForNegativeSpan
        End Get
        Set(ByVal value As Boolean)
            Me._DoubleFloatingLoadLaneMomentForNegativeSpan = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the live list rather than a copy, so callers can add or remove loads directly.
    ''' </summary>
    Public ReadOnly Property Loads() As List(Of VehicleLoad)
        Get
            Return Me._Loads
        End Get
    End Property

#End Region

#Region " Centrifugal Loading "
    ''' <summary>
    ''' Superelevation starts off, with an axle factor of 1.0 and a uniform factor of 0.0; a
    ''' superelevationEffects element switches it on and replaces only the factors it names.
    ''' </summary>
    Private _AdjustForSuperelevation As Boolean = False
    Private _SuperelevationAxleLoadFactor As Double = 1.0
    Private _SuperelevationUniformLoadFactor As Double = 0.0
    ''' <summary>
    ''' ReadXML always sets this together with CentrifugalScaleValue, choosing Velocity2OverG for a
    ''' velocity element and Length for a length element.
    ''' </summary>
    Private _CentrifugalScaleOption As VehicleCentrifugalScaleType = VehicleCentrifugalScaleType.Velocity2OverG
    Private _CentrifugalScaleValue As Double = 0.0
    Private _CentrifugalAxleLoadFactor As Double = 1.0
    Private _CentrifugalUniformLoadFactor As Double = 0.0
    ''' <summary>
    ''' Defaults to True, unlike the other flags, and only a considerOverturning attribute on
    ''' centrifugalLoads changes it.
    ''' </summary>
    Private _CentrifugalOverturning As Boolean = True

    Public Property AdjustForSuperelevation() As Boolean
        Get
            Return _AdjustForSuperelevation
        End Get
        Set(ByVal value As Boolean)
            _AdjustForSuperelevation = value
        End Set
    End Property
    Public Property SuperelevationAxleLoadFactor() As Double
        Get
            Return _SuperelevationAxleLoadFactor
        End Get
        Set(ByVal value As Double)
            _SuperelevationAxleLoadFactor = value
        End Set
    End Property
    Public Property SuperelevationUniformLoadFactor() As Double
        Get
            Return _SuperelevationUniformLoadFactor
        End Get
        Set(ByVal value As Double)
            _SuperelevationUniformLoadFactor = value
        End Set
    End Property
    Public Property CentrifugalScaleOption() As VehicleCentrifugalScaleType
        Get
            Return _CentrifugalScaleOption
        End Get
        Set(ByVal value As VehicleCentrifugalScaleType)
            _CentrifugalScaleOption = value
        End Set
    End Property
    Public Property CentrifugalScaleValue() As Double
        Get
            Return _CentrifugalScaleValue
        End Get
        Set(ByVal value As Double)
            _CentrifugalScaleValue = value
        End Set
    End Property
    Public Property CentrifugalAxleLoadFactor() As Double
        Get
            Return _CentrifugalAxleLoadFactor
        End Get
        Set(ByVal value As Double)
            _CentrifugalAxleLoadFactor = value
        End Set
    End Property
    Public Property CentrifugalUniformLoadFactor() As Double
        Get
            Return _CentrifugalUniformLoadFactor
        End Get
        Set(ByVal value As Double)
            _CentrifugalUniformLoadFactor = value
        End Set
    End Property
    Public Property CentrifugalOverturning() As Boolean
        Get
            Return _CentrifugalOverturning
        End Get
        Set(ByVal value As Boolean)
            _CentrifugalOverturning = value
        End Set
    End Property
#End Region

#Region " Braking/Acceleration Loadings "

    ''' <summary>
    ''' Each of the three sets pairs a flag with axle and uniform factors; reading either factor of
    ''' a set turns its flag on, and a factor not read stays 0.0.
    ''' </summary>
    Private _Braking1LoadFactors As Boolean = False
    Private _Braking1AxleLoadFactor As Double = 0.0
    Private _Braking1UniformLoadFactor As Double = 0.0

    Private _Braking2LoadFactors As Boolean = False
    Private _Braking2AxleLoadFactor As Double = 0.0
    Private _Braking2UniformLoadFactor As Double = 0.0

    Private _BrakingSkewLoadFactors As Boolean = False
    Private _BrakingSkewAxleLoadFactor As Double = 0.0
    Private _BrakingSkewUniformLoadFactor As Double = 0.0

    Public Property Braking1LoadFactors() As Boolean
        Get
            Return _Braking1LoadFactors
        End Get
        Set(ByVal value As Boolean)
            _Braking1LoadFactors = value
        End Set
    End Property
    Public Property Braking1AxleLoadFactor() As Double
        Get
            Return _Braking1AxleLoadFactor
        End Get
        Set(ByVal value As Double)
            _Braking1AxleLoadFactor = value
        End Set
    End Property
    Public Property Braking1UniformLoadFactor() As Double
        Get
            Return _Braking1UniformLoadFactor
        End Get
        Set(ByVal value As Double)
            _Braking1UniformLoadFactor = value
        End Set
    End Property
    Public Property Braking2LoadFactors() As Boolean
        Get
            Return _Braking2LoadFactors
        End Get
        Set(ByVal value As Boolean)
            _Braking2LoadFactors = value
        End Set
    End Property
    Public Property Braking2AxleLoadFactor() As Double
        Get
            Return _Braking2AxleLoadFactor
        End Get
        Set(ByVal value As Double)
            _Braking2AxleLoadFactor = value
        End Set
    End Property
    Public Property Braking2UniformLoadFactor() As Double
        Get
            Return _Braking2UniformLoadFactor
        End Get
        Set(ByVal value As Double)
            _Braking2UniformLoadFactor = value
        End Set
    End Property
    Public Property BrakingSkewLoadFactors() As Boolean
        Get
            Return _BrakingSkewLoadFactors
        End Get
        Set(ByVal value As Boolean)
            _BrakingSkewLoadFactors = value
        End Set
    End Property
    Public Property BrakingSkewAxleLoadFactor() As Double
        Get
            Return _BrakingSkewAxleLoadFactor
        End Get
        Set(ByVal value As Double)
            _BrakingSkewAxleLoadFactor = value
        End Set
    End Property
    Public Property BrakingSkewUniformLoadFactor() As Double
        Get
            Return _BrakingSkewUniformLoadFactor
        End Get
        Set(ByVal value As Double)
            _BrakingSkewUniformLoadFactor = value
        End Set
    End Property
#End Region

#Region " Nosing Load "
    ''' <summary>
    ''' Read from the text of a nosingLoad element; stays 0.0 when none is present.
    ''' </summary>
    Private _NosingLoad As Double = 0.0
    Public Property NosingLoad() As Double
        Get
            Return Me._NosingLoad
        End Get
        Set(ByVal value As Double)
            Me._NosingLoad = value
        End Set
    End Property
#End Region

#Region " XML "

    ''' <summary>
    ''' Parses a vehicle element: a settings child goes to the VehicleSettings object, and a loads
    ''' child supplies scale-factor attributes and one child element per load or effect. Other
    ''' children of the vehicle element are ignored.
    ''' </summary>
    Friend Overrides Sub ReadXML(ByVal element As System.Xml.Linq.XElement)

        Dim m As XNamespace = XMLHelper.XMLNamespace

        ' Declared outside the loop and reassigned per element; ReadXMLLoad only runs when skip is
        ' False, which happens only after one of the four ordinary load cases has created a new
        ' instance, so it is never Nothing there.
        Dim vload As VehicleLoad = Nothing

        For Each x As XElement In element.Elements

            ' Element names are compared with the library namespace attached, so an element
            ' without that namespace matches neither branch and is passed over.
            If x.Name = m + "settings" Then
                _Settings.ReadXML(x)
            ElseIf x.Name = m + "loads" Then

                ' Attribute names are matched without a namespace. CBool accepts "True" or "False"
                ' in any letter case and numeric text, and throws InvalidCastException on other
                ' text.
                For Each attribute As XAttribute In x.Attributes
                    Select Case attribute.Name
                        Case "axleFactor" : _AxleLoadScaleFactor = XMLHelper.ConvertStringToDouble(attribute.Value)
                        Case "uniformFactor" : _UniformLoadScaleFactor = XMLHelper.ConvertStringToDouble(attribute.Value)
                        Case "floatingFactor" : _FloatingLoadScaleFactor = XMLHelper.ConvertStringToDouble(attribute.Value)
                        Case "horizontalLoadOnly" : _HorizontalLoadOnly = CBool(attribute.Value)
                    End Select
                Next

                For Each xLoad As XElement In x.Elements

                    ' Reset for each child; cases that add their own loads or only set fields mark
                    ' it True so the shared ReadXMLLoad step below is bypassed.
                    Dim skip As Boolean = False

                    Select Case xLoad.Name
                        ' The four ordinary kinds only pick the VehicleLoadType here; their
                        ' content is read after the Select.
                        Case m + "leading" : vload = New VehicleLoad(VehicleLoadType.LeadingLoad)
                        Case m + "fixedLength" : vload = New VehicleLoad(VehicleLoadType.FixedLength)
                        Case m + "variableLength" : vload = New VehicleLoad(VehicleLoadType.VariableLength)
                        Case m + "trailing" : vload = New VehicleLoad(VehicleLoadType.TrailingLoad)

                        ' Each laneMoments or otherResponses child becomes its own load, read and
                        ' appended here, so one floatingAxleLoads element holding both adds two
                        ' entries, and one holding neither adds none.
                        Case m + "floatingAxleLoads"
                            skip = True
                            For Each attribute As XAttribute In xLoad.Attributes
                                If attribute.Name = "doubleLaneMomentNegativeSpan" Then
                                    _DoubleFloatingLoadLaneMomentForNegativeSpan = CBool(attribute.Value)
                                End If
                            Next
                            For Each xData As XElement In xLoad.Elements
                                If xData.Name = m + "laneMoments" Then
                                    vload = New VehicleLoad(VehicleLoadType.FloatingAxleMoments)
                                    vload.ReadXMLFloatingLoad(xData)
                                    _Loads.Add(vload)
                                ElseIf xData.Name = m + "otherResponses" Then
                                    vload = New VehicleLoad(VehicleLoadType.FloatingAxleOther)
                                    vload.ReadXMLFloatingLoad(xData)
                                    _Loads.Add(vload)
                                End If
                            Next

                        Case m + "superelevationEffects"
                            skip = True
                            ' The element's presence alone switches superelevation on, even if it
                            ' holds no factor elements.
                            _AdjustForSuperelevation = True
                            For Each xData As XElement In xLoad.Elements
                                If xData.Name = m + "axleLoadFactor" Then
                                    _SuperelevationAxleLoadFactor = XMLHelper.ConvertStringToDouble(xData.Value)
                                ElseIf xData.Name = m + "uniformLoadFactor" Then
                                    _SuperelevationUniformLoadFactor = XMLHelper.ConvertStringToDouble(xData.Value)
                                End If
                            Next

                        Case m + "centrifugalLoads"
                            skip = True
                            ' As with superelevation, presence alone switches centrifugal loading
                            ' on.
                            _ConsiderCentrifugal = True
                            For Each attribute As XAttribute In xLoad.Attributes
                                If attribute.Name = "considerOverturning" Then
                                    _CentrifugalOverturning = CBool(attribute.Value)
                                End If
                            Next
                            For Each xData As XElement In xLoad.Elements
                                If xData.Name = m + "loadData" Then
                                    ' If loadData holds velocity 80 and then length 120, the value
                                    ' ends as 120 with option Length, since the later element
                                    ' overwrites both fields.
                                    For Each xDataVal As XElement In xData.Elements
                                        If xDataVal.Name = m + "velocity" Then
                                            _CentrifugalScaleValue = XMLHelper.ConvertStringToDouble(xDataVal.Value)
                                            _CentrifugalScaleOption = VehicleCentrifugalScaleType.Velocity2OverG
                                        ElseIf xDataVal.Name = m + "length" Then
                                            _CentrifugalScaleValue = XMLHelper.ConvertStringToDouble(xDataVal.Value)
                                            _CentrifugalScaleOption = VehicleCentrifugalScaleType.Length
                                        End If
                                    Next
                                ElseIf xData.Name = m + "axleLoadFactor" Then
                                    _CentrifugalAxleLoadFactor = XMLHelper.ConvertStringToDouble(xData.Value)
                                ElseIf xData.Name = m + "uniformLoadFactor" Then
                                    _CentrifugalUniformLoadFactor = XMLHelper.ConvertStringToDouble(xData.Value)
                                End If
                            Next

                        Case m + "brakingAccelLoads"
                            skip = True
                            ' Turns braking/acceleration on even when no factor elements follow;
                            ' each set's flag then depends on which factors appear.
                            _ConsiderBrakingAccel = True
                            For Each xData As XElement In xLoad.Elements
                                Select Case xData.Name
                                    ' Example: an element holding only uniformLoadSet2Factor of
                                    ' 0.5 leaves Braking2LoadFactors True,
                                    ' Braking2UniformLoadFactor 0.5 and Braking2AxleLoadFactor at
                                    ' 0.0, with set 1 and the skew set untouched.
                                    Case m + "axleLoadSet1Factor"
                                        _Braking1LoadFactors = True
                                        _Braking1AxleLoadFactor = XMLHelper.ConvertStringToDouble(xData.Value)
                                    Case m + "uniformLoadSet1Factor"
                                        _Braking1LoadFactors = True
                                        _Braking1UniformLoadFactor = XMLHelper.ConvertStringToDouble(xData.Value)
                                    Case m + "axleLoadSet2Factor"
                                        _Braking2LoadFactors = True
                                        _Braking2AxleLoadFactor = XMLHelper.ConvertStringToDouble(xData.Value)
                                    Case m + "uniformLoadSet2Factor"
                                        _Braking2LoadFactors = True
                                        _Braking2UniformLoadFactor = XMLHelper.ConvertStringToDouble(xData.Value)
                                    Case m + "axleLoadSkewFactor"
                                        _BrakingSkewLoadFactors = True
                                        _BrakingSkewAxleLoadFactor = XMLHelper.ConvertStringToDouble(xData.Value)
                                    Case m + "uniformLoadSkewFactor"
                                        _BrakingSkewLoadFactors = True
                                        _BrakingSkewUniformLoadFactor = XMLHelper.ConvertStringToDouble(xData.Value)
                                End Select
                            Next

                        Case m + "nosingLoad"
                            skip = True
                            ' XElement.Value joins the text of all descendants, so any nested text
                            ' becomes part of the string converted.
                            _NosingLoad = XMLHelper.ConvertStringToDouble(xLoad.Value)

                        ' An element none of the cases know adds no load.
                        Case Else : skip = True

                    End Select

                    ' Appending after ReadXMLLoad keeps loads in the order their elements appear,
                    ' interleaved with floating-axle loads added earlier in the same loop.
                    If Not skip Then
                        vload.ReadXMLLoad(xLoad)
                        _Loads.Add(vload)
                    End If

                Next
            End If

        Next

    End Sub

#End Region

End Class
