Option Explicit On

Imports System.Windows

Public Class PrecastI
    Inherits FrameSection


    Public Overrides ReadOnly Property Type As FrameSectionType
        Get
            Return FrameSectionType.PrecastI
        End Get
    End Property
    Public Property TopFlangeWidth As Double
    Public Property BottomFlangeWidth As Double
    Public Property TopFlangeInnerFilletWidth As Double
    Public Property BottomFlangeInnerFilletWidth As Double
    Public Property TotalDepth As Double
    Public Property TopFlangeDepth As Double
    Public Property TopFlangeInnerFilletDepth As Double
    Public Property TopFlangeOuterFilletDepth As Double
    Public Property BottomFlangeDepth As Double
    Public Property BottomFlangeInnerFilletDepth As Double
    Public Property BottomFlangeOuterFilletDepth As Double
    Public Property BottomFlangeChamfer As Double

	Public Property WebThicknessTop As Double
	Public Property WebThicknessBottom As Double


	''' <summary>
	''' The outline follows the right side down, then the bottom, then the left side up. It ends at
	''' (x0, TopFlangeDepth), directly below the first point.
	''' </summary>
	Friend Overrides Function GetPolygonPoints() As Windows.Media.PointCollection
		Dim polygon = New Media.PointCollection
		'Precast I Girder (Virginia Department of Transportation (VDDT) Standard for Pretensioned Precast Girders 2001
		'Begins at the top left corner of the beam and steps counter clockwise.
		Dim topFlangeBevel = (TopFlangeWidth - WebThicknessTop - 2.0 * TopFlangeInnerFilletWidth) / 2.0
		' The horizontal run of each flange's outer fillet on one side: half of what is left after
		' the web and both inner fillets. For example, TopFlangeWidth 12, WebThicknessTop 6 and
		' TopFlangeInnerFilletWidth 2 give (12 - 6 - 4) / 2 = 1.
		Dim bottomFlangeBevel = (BottomFlangeWidth - WebThicknessBottom - 2.0 * BottomFlangeInnerFilletWidth) / 2.0
		' Height of the web's straight part: the total depth minus the six flange and fillet
		' depths above and below it.
		Dim yWeb = TotalDepth - TopFlangeDepth - TopFlangeOuterFilletDepth - TopFlangeInnerFilletDepth - BottomFlangeDepth - BottomFlangeOuterFilletDepth - BottomFlangeInnerFilletDepth
		With polygon
			'start at the top left corner of the figure at y = 0.0.
			If TopFlangeWidth > BottomFlangeWidth Then
				.Add(New Point(0.0, 0.0))
			Else
				' Shifts the top flange right so both flanges share one centerline when the bottom
				' flange is wider.
				.Add(New Point(0.5 * (BottomFlangeWidth - TopFlangeWidth), 0.0))
			End If
			.Add(New Point(polygon(0).X + TopFlangeWidth, polygon(0).Y))
			.Add(New Point(polygon(1).X, polygon(1).Y + TopFlangeDepth))
			.Add(New Point(polygon(2).X - topFlangeBevel, polygon(2).Y + TopFlangeOuterFilletDepth)) 'topFlangeSoffit
			.Add(New Point(polygon(3).X - TopFlangeInnerFilletWidth, polygon(3).Y + TopFlangeInnerFilletDepth))
			' Point 4 sits at centerline + WebThicknessTop/2, so this step moves out to centerline
			' + WebThicknessBottom/2, giving the web's taper.
			.Add(New Point(polygon(4).X + 0.5 * (WebThicknessBottom - WebThicknessTop), polygon(4).Y + yWeb))
			.Add(New Point(polygon(5).X + BottomFlangeInnerFilletWidth, polygon(5).Y + BottomFlangeInnerFilletDepth))
			.Add(New Point(polygon(6).X + bottomFlangeBevel, polygon(6).Y + BottomFlangeOuterFilletDepth))
			' Point 7 lies at y = TotalDepth - BottomFlangeDepth. This step and the chamfer step
			' below it bring y to TotalDepth.
			.Add(New Point(polygon(7).X, polygon(7).Y + (BottomFlangeDepth - BottomFlangeChamfer)))
			.Add(New Point(polygon(8).X - BottomFlangeChamfer, polygon(8).Y + BottomFlangeChamfer))
			' Spans the flat bottom between the two chamfers, ending at the left chamfer's top
			' corner.
			.Add(New Point(polygon(9).X - BottomFlangeWidth + 2.0 * BottomFlangeChamfer, polygon(9).Y))
			.Add(New Point(polygon(10).X - BottomFlangeChamfer, polygon(10).Y - BottomFlangeChamfer))
			.Add(New Point(polygon(11).X, polygon(11).Y + BottomFlangeChamfer - BottomFlangeDepth))
			.Add(New Point(polygon(12).X + bottomFlangeBevel, polygon(12).Y - BottomFlangeOuterFilletDepth))
			.Add(New Point(polygon(13).X + BottomFlangeInnerFilletWidth, polygon(13).Y - BottomFlangeInnerFilletDepth))
			' Mirrors the web taper on the left side, moving from centerline -
			' WebThicknessBottom/2 to centerline - WebThicknessTop/2.
			.Add(New Point(polygon(14).X + 0.5 * (WebThicknessBottom - WebThicknessTop), polygon(14).Y - yWeb))
			.Add(New Point(polygon(15).X - TopFlangeInnerFilletWidth, polygon(15).Y - TopFlangeInnerFilletDepth))
			.Add(New Point(polygon(16).X - topFlangeBevel, polygon(16).Y - TopFlangeOuterFilletDepth)) 'topFlangeSoffit
		End With
		Return polygon
	End Function

#Region "XML Functions"

	Friend Overrides Sub ReadXML(element As XElement)
		Dim ns = XMLHelper.XMLNamespace
		' Child elements other than "dimensions" and "properties" are ignored.
		For Each elem In element.Elements
			If elem.Name = ns + "dimensions" Then
				' Each named child must be present, because .Value on a missing element throws a
				' NullReferenceException.
				TopFlangeWidth = XMLHelper.ConvertStringToDouble(elem.Element(ns + "topFlangeWidth").Value)
				BottomFlangeWidth = XMLHelper.ConvertStringToDouble(elem.Element(ns + "bottomFlangeWidth").Value)
				TopFlangeInnerFilletWidth = XMLHelper.ConvertStringToDouble(elem.Element(ns + "topFlangeInnerFilletWidth").Value)
				BottomFlangeInnerFilletWidth = XMLHelper.ConvertStringToDouble(elem.Element(ns + "bottomFlangeInnerFilletWidth").Value)
				TotalDepth = XMLHelper.ConvertStringToDouble(elem.Element(ns + "totalDepth").Value)
				TopFlangeDepth = XMLHelper.ConvertStringToDouble(elem.Element(ns + "topFlangeDepth").Value)
				TopFlangeInnerFilletDepth = XMLHelper.ConvertStringToDouble(elem.Element(ns + "topFlangeInnerFilletDepth").Value)
				TopFlangeOuterFilletDepth = XMLHelper.ConvertStringToDouble(elem.Element(ns + "topFlangeOuterFilletDepth").Value)
				BottomFlangeDepth = XMLHelper.ConvertStringToDouble(elem.Element(ns + "bottomFlangeDepth").Value)
				BottomFlangeInnerFilletDepth = XMLHelper.ConvertStringToDouble(elem.Element(ns + "bottomFlangeInnerFilletDepth").Value)
				BottomFlangeOuterFilletDepth = XMLHelper.ConvertStringToDouble(elem.Element(ns + "bottomFlangeOuterFilletDepth").Value)
				BottomFlangeChamfer = XMLHelper.ConvertStringToDouble(elem.Element(ns + "bottomFlangeChamfer").Value)
				WebThicknessTop = XMLHelper.ConvertStringToDouble(elem.Element(ns + "webThicknessTop").Value)
				WebThicknessBottom = XMLHelper.ConvertStringToDouble(elem.Element(ns + "webThicknessBottom").Value)
			ElseIf elem.Name = ns + "properties" Then
				ReadXMLProperties(elem)
			End If
		Next
	End Sub
#End Region

End Class
