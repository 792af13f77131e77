''' <summary>
''' Abstract base for library frame sections. Subclasses supply Type and the outline polygon from
''' GetPolygonPoints. The shared section properties are filled by ReadXMLProperties from a
''' properties element that a subclass's ReadXML passes in. The base ReadXML reads nothing, so a
''' subclass that does not override it leaves these properties unset.
''' </summary>
Public MustInherit Class FrameSection
    Inherits LibraryItem

    Public MustOverride ReadOnly Property Type() As FrameSectionType

    Public Property Area() As Double
    Public Property TorsionConstant() As Double

    Public Property Inertia33() As Double
    Public Property ElasticModulus33Top() As Double
    Public Property ElasticModulus33Bottom() As Double
    Public Property PlasticModulus33() As Double
    Public Property RadiusOfGyration33() As Double
    Public Property ShearArea3() As Double

    Public Property Inertia22() As Double
    Public Property ElasticModulus22Left() As Double
    Public Property ElasticModulus22Right() As Double
    Public Property PlasticModulus22() As Double
    Public Property RadiusOfGyration22() As Double
    Public Property ShearArea2() As Double

    Friend MustOverride Function GetPolygonPoints() As Windows.Media.PointCollection

    Friend Overrides Sub ReadXML(element As System.Xml.Linq.XElement)
        'just a place holder
    End Sub

    Protected Sub ReadXMLProperties(element As System.Xml.Linq.XElement)

        Dim xmlNameSpace = "{" & XMLHelper.XMLNamespace.NamespaceName & "}"

        ' Only direct children are inspected; unknown element names are ignored, and a property
        ' whose element is absent keeps its current value, zero on a new instance.
        For Each item In element.Elements

            Select Case item.Name

                ' Values are parsed with the invariant culture, so "12.5" reads as 12.5 whatever
                ' the machine locale, and text that is not a number throws rather than being
                ' skipped.
                Case xmlNameSpace & "area" : _Area = XMLHelper.ConvertStringToDouble(item.Value)
                Case xmlNameSpace & "torsionConstant" : _TorsionConstant = XMLHelper.ConvertStringToDouble(item.Value)

                ' A repeated element name overwrites the value read earlier.
                Case xmlNameSpace & "inertia33" : _Inertia33 = XMLHelper.ConvertStringToDouble(item.Value)
                Case xmlNameSpace & "elasticModulus33Top" : _ElasticModulus33Top = XMLHelper.ConvertStringToDouble(item.Value)
                Case xmlNameSpace & "elasticModulus33Bottom" : _ElasticModulus33Bottom = XMLHelper.ConvertStringToDouble(item.Value)
                Case xmlNameSpace & "plasticModulus33" : _PlasticModulus33 = XMLHelper.ConvertStringToDouble(item.Value)
                Case xmlNameSpace & "radiusOfGyration33" : _RadiusOfGyration33 = XMLHelper.ConvertStringToDouble(item.Value)
                Case xmlNameSpace & "shearArea3" : _ShearArea3 = XMLHelper.ConvertStringToDouble(item.Value)

                Case xmlNameSpace & "inertia22" : _Inertia22 = XMLHelper.ConvertStringToDouble(item.Value)
                Case xmlNameSpace & "elasticModulus22Left" : _ElasticModulus22Left = XMLHelper.ConvertStringToDouble(item.Value)
                Case xmlNameSpace & "elasticModulus22Right" : _ElasticModulus22Right = XMLHelper.ConvertStringToDouble(item.Value)
                Case xmlNameSpace & "plasticModulus22" : _PlasticModulus22 = XMLHelper.ConvertStringToDouble(item.Value)
                Case xmlNameSpace & "radiusOfGyration22" : _RadiusOfGyration22 = XMLHelper.ConvertStringToDouble(item.Value)
                Case xmlNameSpace & "shearArea2" : _ShearArea2 = XMLHelper.ConvertStringToDouble(item.Value)

            End Select
        Next

    End Sub


End Class
