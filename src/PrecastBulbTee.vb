''' <summary>
''' Bulb-tee precast section. ReadXML loads the geometric dimensions and the shared section
''' properties from its XML element, and GetPolygonPoints turns those dimensions into an outline.
''' The outline is traced clockwise on screen from the top-left corner of the top flange, with y
''' growing downward. Both flanges are centred on one vertical axis, and the vertical steps add up
''' to TotalDepth.
''' </summary>
Public Class PrecastBulbTee
    Inherits FrameSection

    Public Overrides ReadOnly Property Type() As FrameSectionType
        Get
            Return FrameSectionType.PrecastBulbTee
        End Get
    End Property

    Public Property TopFlangeWidth() As Double
    Public Property BottomFlangeWidth() As Double

    Public Property TopFlangeInnerFilletWidth() As Double
    Public Property BottomFlangeInnerFilletWidth() As Double

    Public Property TotalDepth() As Double

    Public Property TopFlangeDepth() As Double
    Public Property TopFlangeInnerFilletDepth() As Double
    Public Property TopFlangeOuterFilletDepth() As Double
    Public Property BottomFlangeDepth() As Double
    Public Property BottomFlangeInnerFilletDepth() As Double
    Public Property BottomFlangeOuterFilletDepth() As Double
    Public Property BottomFlangeChamfer() As Double

    Public Property WebThicknessTop() As Double
    Public Property WebThicknessBottom() As Double

    Friend Overrides Function GetPolygonPoints() As System.Windows.Media.PointCollection

        Dim points = New Windows.Media.PointCollection

        ' Dimension calculations
        Dim topFlangeBevel = (_TopFlangeWidth - _WebThicknessTop - (2 * _TopFlangeInnerFilletWidth)) / 2
        Dim bottomFlangeBevel = (_BottomFlangeWidth - _WebThicknessBottom - (2 * _BottomFlangeInnerFilletWidth)) / 2
        ' Web height is whatever depth remains after both flanges and their fillets, which makes
        ' the y steps of the outline sum exactly to TotalDepth.
        Dim webLength = _TotalDepth - _TopFlangeDepth - _TopFlangeOuterFilletDepth - _TopFlangeInnerFilletDepth - _BottomFlangeDepth - _BottomFlangeOuterFilletDepth - _BottomFlangeInnerFilletDepth
        With points

            ' Shifts the narrower top flange right by half the width difference so both flanges
            ' share a centre line; equal widths start at 0.
            If _TopFlangeWidth > _BottomFlangeWidth Then
                .Add(New Windows.Point(0, 0))
            Else
                .Add(New Windows.Point(0.5 * (_BottomFlangeWidth - _TopFlangeWidth), 0))
            End If
            ' Each point is an offset from the one before it, read back through points(i), so the
            ' Add order defines the outline.
            .Add(New Windows.Point(points(0).X + _TopFlangeWidth, points(0).Y))
            .Add(New Windows.Point(points(1).X, points(1).Y + _TopFlangeDepth))
            .Add(New Windows.Point(points(2).X - topFlangeBevel, points(2).Y + _TopFlangeOuterFilletDepth))
            ' After the bevel and inner fillet the x lies on the right face of the web; with the
            ' numbers above, 1000 - 325 - 100 = 575, which is the centre 500 plus half the web,
            ' 75.
            .Add(New Windows.Point(points(3).X - _TopFlangeInnerFilletWidth, points(3).Y + _TopFlangeInnerFilletDepth))
            ' Each web face slopes outward by half the difference between bottom and top web
            ' thickness.
            .Add(New Windows.Point(points(4).X + 0.5 * (_WebThicknessBottom - _WebThicknessTop), points(4).Y + webLength))
            .Add(New Windows.Point(points(5).X + _BottomFlangeInnerFilletWidth, points(5).Y + _BottomFlangeInnerFilletDepth))
            .Add(New Windows.Point(points(6).X + bottomFlangeBevel, points(6).Y + _BottomFlangeOuterFilletDepth))
            .Add(New Windows.Point(points(7).X, points(7).Y + (_BottomFlangeDepth - _BottomFlangeChamfer)))
            ' The chamfer cuts the bottom corner at 45 degrees, moving equally in x and y.
            .Add(New Windows.Point(points(8).X - _BottomFlangeChamfer, points(8).Y + _BottomFlangeChamfer))
            .Add(New Windows.Point(points(9).X - _BottomFlangeWidth + (2 * _BottomFlangeChamfer), points(9).Y))
            .Add(New Windows.Point(points(10).X - _BottomFlangeChamfer, points(10).Y - _BottomFlangeChamfer))
            .Add(New Windows.Point(points(11).X, points(11).Y + _BottomFlangeChamfer - _BottomFlangeDepth))
            .Add(New Windows.Point(points(12).X + bottomFlangeBevel, points(12).Y - _BottomFlangeOuterFilletDepth))
            .Add(New Windows.Point(points(13).X + _BottomFlangeInnerFilletWidth, points(13).Y - _BottomFlangeInnerFilletDepth))
            ' Climbs the left web face, mirroring the slope used for point 5.
            .Add(New Windows.Point(points(14).X + 0.5 * (_WebThicknessBottom - _WebThicknessTop), points(14).Y - webLength))
            .Add(New Windows.Point(points(15).X - _TopFlangeInnerFilletWidth, points(15).Y - _TopFlangeInnerFilletDepth))
            ' No copy of point 0 is appended; this last point lies TopFlangeDepth straight below
            ' it, giving 18 points in all.
            .Add(New Windows.Point(points(16).X - topFlangeBevel, points(16).Y - _TopFlangeOuterFilletDepth))

        End With

        Return points

    End Function

    Friend Overrides Sub ReadXML(element As System.Xml.Linq.XElement)

        Dim xmlNameSpace = "{" & XMLHelper.XMLNamespace.NamespaceName & "}"

        For Each item In element.Elements

            ' Element names are compared in the library namespace; children other than dimensions
            ' and properties are ignored, and their order does not matter.
            If item.Name = xmlNameSpace & "dimensions" Then

                ' Each of these children must exist, since Element returns Nothing for a missing
                ' one and reading its Value then throws.
                _TopFlangeWidth = XMLHelper.ConvertStringToDouble(item.Element(xmlNameSpace & "topFlangeWidth").Value)
                _BottomFlangeWidth = XMLHelper.ConvertStringToDouble(item.Element(xmlNameSpace & "bottomFlangeWidth").Value)
                _TopFlangeInnerFilletWidth = XMLHelper.ConvertStringToDouble(item.Element(xmlNameSpace & "topFlangeInnerFilletWidth").Value)
                _BottomFlangeInnerFilletWidth = XMLHelper.ConvertStringToDouble(item.Element(xmlNameSpace & "bottomFlangeInnerFilletWidth").Value)
                _TotalDepth = XMLHelper.ConvertStringToDouble(item.Element(xmlNameSpace & "totalDepth").Value)
                _TopFlangeDepth = XMLHelper.ConvertStringToDouble(item.Element(xmlNameSpace & "topFlangeDepth").Value)
                _TopFlangeInnerFilletDepth = XMLHelper.ConvertStringToDouble(item.Element(xmlNameSpace & "topFlangeInnerFilletDepth").Value)
                _TopFlangeOuterFilletDepth = XMLHelper.ConvertStringToDouble(item.Element(xmlNameSpace & "topFlangeOuterFilletDepth").Value)
                _BottomFlangeDepth = XMLHelper.ConvertStringToDouble(item.Element(xmlNameSpace & "bottomFlangeDepth").Value)
                _BottomFlangeInnerFilletDepth = XMLHelper.ConvertStringToDouble(item.Element(xmlNameSpace & "bottomFlangeInnerFilletDepth").Value)
                _BottomFlangeOuterFilletDepth = XMLHelper.ConvertStringToDouble(item.Element(xmlNameSpace & "bottomFlangeOuterFilletDepth").Value)
                _BottomFlangeChamfer = XMLHelper.ConvertStringToDouble(item.Element(xmlNameSpace & "bottomFlangeChamfer").Value)
                _WebThicknessTop = XMLHelper.ConvertStringToDouble(item.Element(xmlNameSpace & "webThicknessTop").Value)
                _WebThicknessBottom = XMLHelper.ConvertStringToDouble(item.Element(xmlNameSpace & "webThicknessBottom").Value)

            ElseIf item.Name = xmlNameSpace & "properties" Then

                Me.ReadXMLProperties(item)

            End If

        Next

    End Sub

End Class
