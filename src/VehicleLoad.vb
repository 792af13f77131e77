''' <summary>
''' Holds one vehicle load definition: a distance range, a uniform load with its width settings and
''' an axle load with its width settings, plus a length type supplied at construction. The
''' constructor stores the length type and then calls Initialize, which resets every other field to
''' its default. The XML readers then overwrite only the fields whose attributes or child elements
''' are present, so anything the XML omits keeps the default from Initialize. ReadXMLLoad dispatches
''' the uniform and axle children to their private readers, while ReadXMLFloatingLoad fills the axle
''' fields straight from the element it is given.
''' </summary>
Public Class VehicleLoad

#Region " Properties "

	Private _LengthType As VehicleLoadType
	Public Sub New(ByVal loadLengthType As VehicleLoadType)
		Me._LengthType = loadLengthType

		' Runs after the length type is stored, so every other field starts at a known default
		' before any XML is read.
		Me.Initialize()
	End Sub

	''' <summary>
	''' Resets every field except LengthType, so calling it again clears values already read from
	''' XML but keeps the type. Widths default to 1 and loads and distances default to 0.
	''' </summary>
	Public Sub Initialize()
		_MinDistance = 0
		_MaxDistance = 0
		_UniformWidthType = VehicleUniformLoadWidthType.Fixed
		_UniformWidth = 1
		_UniformLoad = 0
		_AxleWidthType = VehicleAxleLoadWidthType.FixedWidthLine
		_AxleWidth = 1
		_AxleLoad = 0
	End Sub

	Public Property LengthType() As VehicleLoadType
		Get
			Return Me._LengthType
		End Get
		Set(ByVal value As VehicleLoadType)
			Me._LengthType = value
		End Set
	End Property

	Private _MinDistance As Double
	Public Property MinDistance() As Double
		Get
			Return Me._MinDistance
		End Get
		Set(ByVal value As Double)

			Me._MinDistance = value
		End Set
	End Property

	Private _MaxDistance As Double
	Public Property MaxDistance() As Double
		Get
			Return Me._MaxDistance
		End Get
		Set(ByVal value As Double)

			Me._MaxDistance = value
		End Set
	End Property

	Private _UniformWidthType As VehicleUniformLoadWidthType
	Public Property UniformWidthType() As VehicleUniformLoadWidthType
		Get
			Return Me._UniformWidthType
		End Get
		Set(ByVal value As VehicleUniformLoadWidthType)
			Me._UniformWidthType = value
		End Set
	End Property

	Private _UniformWidth As Double
	Public Property UniformWidth() As Double
		Get
			Return Me._UniformWidth
		End Get
		Set(ByVal value As Double)
			Me._UniformWidth = value
		End Set
	End Property

	Private _UniformLoad As Double
	Public Property UniformLoad() As Double
		Get
			Return Me._UniformLoad
		End Get
		Set(ByVal value As Double)
			Me._UniformLoad = value
		End Set
	End Property

	Private _AxleWidthType As VehicleAxleLoadWidthType
	Public Property AxleWidthType() As VehicleAxleLoadWidthType
		Get
			Return Me._AxleWidthType
		End Get
		Set(ByVal value As VehicleAxleLoadWidthType)
			Me._AxleWidthType = value
		End Set
	End Property


	Private _AxleWidth As Double
	Public Property AxleWidth() As Double
		Get
			Return Me._AxleWidth
		End Get
		Set(ByVal value As Double)

			Me._AxleWidth = value
		End Set
	End Property

	Private _AxleLoad As Double
	Public Property AxleLoad() As Double
		Get
			Return Me._AxleLoad
		End Get
		Set(ByVal value As Double)
			Me._AxleLoad = value
		End Set
	End Property

#End Region

#Region " Reading "


	''' <summary>
	''' Attributes are matched by their plain name, while child elements are matched by name in
	''' XMLHelper.XMLNamespace. An unqualified or unknown child is ignored, and unknown attributes
	''' are skipped too.
	''' </summary>
	Friend Sub ReadXMLLoad(ByVal element As XElement)

		Dim ns As XNamespace = XMLHelper.XMLNamespace

		'attributes
		For Each att In element.Attributes
			Select Case att.Name

				Case "minDistance"
					Me._MinDistance = XMLHelper.ConvertStringToDouble(att.Value)
				Case "maxDistance"
					Me._MaxDistance = XMLHelper.ConvertStringToDouble(att.Value)

				Case Else
			End Select
		Next

		'children
		For Each child In element.Elements
			Select Case child.Name

				Case ns + "uniform"
					Me.ReadXMLUniformLoad(child)
				Case ns + "axle"
					Me.ReadXMLAxleLoad(child)

				Case Else
			End Select
		Next

	End Sub

	''' <summary>
	''' The width settings come from attributes, and the load magnitude is the element's own text
	''' content.
	''' </summary>
	Private Sub ReadXMLUniformLoad(ByVal element As XElement)

		'attributes
		For Each att In element.Attributes
			Select Case att.Name
				Case "widthType"
					' Passes Zero as the second argument to the helper. That differs from the
					' Fixed default that Initialize sets.
					Me._UniformWidthType = UI.EnumHelper.GetEnumFromString(Of VehicleUniformLoadWidthType)(att.Value, VehicleUniformLoadWidthType.Zero)
				Case "width"
					Me._UniformWidth = XMLHelper.ConvertStringToDouble(att.Value)
				Case Else
			End Select
		Next

		'value
		Me._UniformLoad = XMLHelper.ConvertStringToDouble(element.Value)

	End Sub

	Private Sub ReadXMLAxleLoad(ByVal element As XElement)

		'attributes
		For Each att In element.Attributes
			Select Case att.Name

				Case "widthType"
					Me._AxleWidthType = UI.EnumHelper.GetEnumFromString(Of VehicleAxleLoadWidthType)(att.Value, VehicleAxleLoadWidthType.OnePoint)
				Case "width"
					Me._AxleWidth = XMLHelper.ConvertStringToDouble(att.Value)

				Case Else
			End Select
		Next

		'value
		Me._AxleLoad = XMLHelper.ConvertStringToDouble(element.Value)

	End Sub

	''' <summary>
	''' Reads an element the same way ReadXMLAxleLoad does but is reachable from outside the class.
	''' It changes only the axle width type, axle width and axle load, and leaves the distances and
	''' uniform fields as they were.
	''' </summary>
	Friend Sub ReadXMLFloatingLoad(ByVal element As XElement)

		'attributes
		For Each att In element.Attributes
			Select Case att.Name

				Case "widthType"
					Me._AxleWidthType = UI.EnumHelper.GetEnumFromString(Of VehicleAxleLoadWidthType)(att.Value, VehicleAxleLoadWidthType.OnePoint)
				Case "width"
					Me._AxleWidth = XMLHelper.ConvertStringToDouble(att.Value)

				Case Else
			End Select
		Next

		'value
		Me._AxleLoad = XMLHelper.ConvertStringToDouble(element.Value)

	End Sub


#End Region

End Class
