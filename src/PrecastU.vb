Option Explicit On

Imports System.Windows

Public Class PrecastU
    Inherits FrameSection


    Public Overrides ReadOnly Property Type As FrameSectionType
        Get
            Return FrameSectionType.PrecastU
        End Get
    End Property
    Public Property TopFlangeWidth As Double
    Public Property BottomFlangeWidth As Double
    Public Property TopFlangeInnerFilletWidth As Double
    Public Property TopFlangeOuterFilletWidth As Double
    Public Property BottomFlangeFilletWidth As Double
    Public Property TotalDepth As Double
    Public Property TopFlangeDepthInner As Double
    Public Property TopFlangeDepthOuter As Double
    Public Property TopFlangeInnerFilletDepth As Double
    Public Property TopFlangeOuterFilletDepth As Double
    Public Property BottomFlangeDepth As Double
    Public Property BottomFlangeFilletDepth As Double
    Public Property WebThickness As Double
    ''' <summary>
    ''' Starts at the left flange tip (0, 0). It runs along the left flange top, down the inside of
    ''' the U, across the inner floor and up the inside right. It then crosses the right flange and
    ''' goes down and around the outer faces. Closing joins (0, TopFlangeDepthOuter) to the start.
    ''' The shape is symmetric about x = TopFlangeWidth / 2.
    ''' </summary>
    Friend Overrides Function GetPolygonPoints() As Windows.Media.PointCollection
        Dim polygon = New Media.PointCollection
        'Precast U Girder (Virginia Department of Transportation (VDDT) Standard for Pretensioned Precast Girders 2001
        'Begins at the top left corner of the beam and steps counter clockwise.
        Dim webSlopeOuter As Double 'slope of the outside web surface
        Dim webMiddleThickness As Double 'thickness of the web at the neutral axis
        Dim topFlangeInnerWebLength As Double 'Length of the top flange (both left and right) not including inner and outer fillet widths
        Dim depthBelowTopFlangeInner As Double
        Dim depthBelowTopFlangeOuter As Double
        Dim topFlangeControlOffset As Double
		' Horizontal run of each outer web face, from the end of the outer top fillet to the
		' bottom flange edge.
		Dim topFlangeOuterOffset = 0.5 * (Me.TopFlangeWidth - 2 * Me.TopFlangeOuterFilletWidth - Me.BottomFlangeWidth)

		depthBelowTopFlangeInner = Me.TotalDepth - Me.TopFlangeDepthInner - Me.TopFlangeInnerFilletDepth
		' Vertical run of the outer web face. It is the divisor for the slope, so it must be
		' positive.
		depthBelowTopFlangeOuter = Me.TotalDepth - Me.TopFlangeDepthOuter - Me.TopFlangeOuterFilletDepth
		Dim webDepth = depthBelowTopFlangeInner - Me.BottomFlangeDepth - Me.BottomFlangeFilletDepth
		' Angle of the webs from vertical. Example: an offset of 15 over a depth of 20 gives tan
		' 0.75 and cos 0.8.
		webSlopeOuter = Math.Atan(topFlangeOuterOffset / depthBelowTopFlangeOuter)
		' Horizontal width of a sloped web whose WebThickness is measured square to its faces.
		' With cos 0.8 a thickness of 6 spans 7.5.
		webMiddleThickness = Me.WebThickness / Math.Cos(webSlopeOuter)
		' x where the inner fillet meets the underside of the left top flange. It is the outer
		' face's x at height depthBelowTopFlangeInner above the soffit, plus the horizontal web
		' width, plus the inner fillet width.
		topFlangeControlOffset = 0.5 * (Me.TopFlangeWidth - Me.BottomFlangeWidth) - topFlangeOuterOffset * (depthBelowTopFlangeInner / depthBelowTopFlangeOuter) + webMiddleThickness + Me.TopFlangeInnerFilletWidth
		' This length makes the right half mirror the left. After the inner floor, the right
		' fillets and the web, the top returns at TopFlangeWidth - topFlangeControlOffset, and the
		' right flange tip lands at x = TopFlangeWidth.
		topFlangeInnerWebLength = Me.TopFlangeWidth - 2 * (topFlangeControlOffset - Me.TopFlangeInnerFilletWidth + Math.Tan(webSlopeOuter) * webDepth + Me.BottomFlangeFilletWidth)

		'top web start left of beam y=0.0 at the top surface
		With polygon
			'start at the top left corner of the figure at y = 0.0.
			.Add(New Point(0.0, 0.0))
            .Add(New Point(polygon(0).X + topFlangeControlOffset, polygon(0).Y))  'xWebInnerTopLeft
            .Add(New Point(polygon(1).X, polygon(1).Y + Me.TopFlangeDepthInner))  'yWebInnerTopLeft
            .Add(New Point(polygon(2).X - Me.TopFlangeInnerFilletWidth, polygon(2).Y + Me.TopFlangeInnerFilletDepth)) 'topFlangeInnerBeveL
            ' The inner face is parallel to the outer face, so its horizontal run over webDepth is
            ' tan(webSlopeOuter) times webDepth.
            .Add(New Point(polygon(3).X + Math.Tan(webSlopeOuter) * webDepth, polygon(3).Y + webDepth)) 'bottomFlangeOuterBevel
            .Add(New Point(polygon(4).X + Me.BottomFlangeFilletWidth, polygon(4).Y + Me.BottomFlangeFilletDepth)) 'bottomFlangeSoffit
            .Add(New Point(polygon(5).X + topFlangeInnerWebLength, polygon(5).Y)) 'xWebInnerBottomLeft
            .Add(New Point(polygon(6).X + Me.BottomFlangeFilletWidth, polygon(6).Y - Me.BottomFlangeFilletDepth)) 'topbottomFlangeSoffitB
            .Add(New Point(polygon(7).X + Math.Tan(webSlopeOuter) * webDepth, polygon(7).Y - webDepth)) 'bottomFlangeOuterBevel


			'Start Top Web Right
            .Add(New Point(polygon(8).X - Me.TopFlangeInnerFilletWidth, polygon(8).Y - Me.TopFlangeInnerFilletDepth)) 'topFlangeInnerBeveL
            .Add(New Point(polygon(9).X, polygon(9).Y - Me.TopFlangeDepthInner))  'yWebInnerTopLeft
            .Add(New Point(polygon(10).X + topFlangeControlOffset, polygon(10).Y))  'xWebInnerTopLeft

			''bottom web start left of beam y=0.0 at the top surface
			''This begins top left of bottom flange and steps clockwise
            .Add(New Point(polygon(11).X, polygon(11).Y + Me.TopFlangeDepthOuter))
            .Add(New Point(polygon(12).X - Me.TopFlangeOuterFilletWidth, polygon(12).Y + Me.TopFlangeOuterFilletDepth)) 'topFlangeSoffit
            ' tan(webSlopeOuter) times depthBelowTopFlangeOuter equals topFlangeOuterOffset. This
            ' point is therefore the bottom flange's right edge, at x = (TopFlangeWidth +
            ' BottomFlangeWidth)/2 and y = TotalDepth.
            .Add(New Point(polygon(13).X - Math.Tan(webSlopeOuter) * depthBelowTopFlangeOuter, polygon(13).Y + depthBelowTopFlangeOuter))  'xFlangeWebLeftOuterTop 
            .Add(New Point(polygon(14).X - Me.BottomFlangeWidth, polygon(14).Y)) 'xFlangeLeft
            ' Climbs the left outer face back to x = TopFlangeOuterFilletWidth, mirroring the
            ' right side.
            .Add(New Point(polygon(15).X - Math.Tan(webSlopeOuter) * depthBelowTopFlangeOuter, polygon(15).Y - depthBelowTopFlangeOuter))  'xFlangeWebLeftOuterTop 
            .Add(New Point(polygon(16).X - Me.TopFlangeOuterFilletWidth, polygon(16).Y - Me.TopFlangeOuterFilletDepth)) 'topFlangeSoffit
        End With
        Return polygon
    End Function

#Region "XML Functions"

    ''' <summary>
    ''' Every child of dimensions must be present: Element returns Nothing for a missing name and
    ''' .Value then throws. A later dimensions element overwrites an earlier one.
    ''' </summary>
    Friend Overrides Sub ReadXML(element As XElement)
        Dim ns = XMLHelper.XMLNamespace
        For Each elem In element.Elements
            If elem.Name = ns + "dimensions" Then
                TopFlangeWidth = XMLHelper.ConvertStringToDouble(elem.Element(ns + "topFlangeWidth").Value)
                BottomFlangeWidth = XMLHelper.ConvertStringToDouble(elem.Element(ns + "bottomFlangeWidth").Value)
                TopFlangeInnerFilletWidth = XMLHelper.ConvertStringToDouble(elem.Element(ns + "topFlangeInnerFilletWidth").Value)
                TopFlangeOuterFilletWidth = XMLHelper.ConvertStringToDouble(elem.Element(ns + "topFlangeOuterFilletWidth").Value)
                BottomFlangeFilletWidth = XMLHelper.ConvertStringToDouble(elem.Element(ns + "bottomFlangeFilletWidth").Value)
                TotalDepth = XMLHelper.ConvertStringToDouble(elem.Element(ns + "totalDepth").Value)
                TopFlangeDepthInner = XMLHelper.ConvertStringToDouble(elem.Element(ns + "topFlangeDepthInner").Value)
                TopFlangeDepthOuter = XMLHelper.ConvertStringToDouble(elem.Element(ns + "topFlangeDepthOuter").Value)
                TopFlangeInnerFilletDepth = XMLHelper.ConvertStringToDouble(elem.Element(ns + "topFlangeInnerFilletDepth").Value)
                TopFlangeOuterFilletDepth = XMLHelper.ConvertStringToDouble(elem.Element(ns + "topFlangeOuterFilletDepth").Value)
                BottomFlangeDepth = XMLHelper.ConvertStringToDouble(elem.Element(ns + "bottomFlangeDepth").Value)
                BottomFlangeFilletDepth = XMLHelper.ConvertStringToDouble(elem.Element(ns + "bottomFlangeFilletDepth").Value)
                WebThickness = XMLHelper.ConvertStringToDouble(elem.Element(ns + "webThickness").Value)
            ElseIf elem.Name = ns + "properties" Then
                ReadXMLProperties(elem)
            End If
        Next
    End Sub
#End Region

End Class
