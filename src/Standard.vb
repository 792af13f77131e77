' Reads a standard library item from XML: it copies the name and unit attributes, then passes each
' frameSectionCollection and vehicleCollection child to a Collection stored in Items under its
' CollectionType name. A collection is created on first use and reused afterwards, so repeated
' elements of one kind read into the same collection.
Imports System.Xml.Linq

Friend Class Standard : Inherits LibraryItem

#Region " Constructors "

    Friend Sub New()

    End Sub

#End Region

#Region " XML "

    Friend Overrides Sub ReadXML(ByVal element As System.Xml.Linq.XElement)

        Dim m As XNamespace = XMLHelper.XMLNamespace
        Dim colType As CollectionType
        Dim c As ILibraryItem

        For Each attrib As XAttribute In element.Attributes

            Select Case attrib.Name
                Case "name" : Me.Name = attrib.Value
                ' NotApplicable is passed as the fallback for text that names no unit.
                Case "lengthUnit" : Me.LengthUnits = ZENLELIX.Core.UI.EnumHelper.GetEnumFromString(Of LengthUnit)(attrib.Value, LengthUnit.NotApplicable)
                Case "forceUnit" : Me.ForceUnits = ZENLELIX.Core.UI.EnumHelper.GetEnumFromString(Of ForceUnit)(attrib.Value, ForceUnit.NotApplicable)
            End Select
        Next

        For Each xcol As XElement In element.Elements(m + "frameSectionCollection")

            colType = CollectionType.FrameSections
            ' Keyed by the enum's name, "FrameSections", so a second frameSectionCollection
            ' element reads into the collection made for the first.
            If Not Items.ContainsKey(colType.ToString) Then
                c = New Collection With {.Type = CollectionType.FrameSections}
                Items.Add(colType.ToString, c)
            Else
                c = Items.Item(colType.ToString)
            End If
            ' Parent is set before ReadXML so the link exists while the collection reads.
            c.Parent = Me
            c.ReadXML(xcol)
        Next

        For Each xcol As XElement In element.Elements(m + "vehicleCollection")
            colType = CollectionType.Vehicles
            If Not Items.ContainsKey(colType.ToString) Then
                c = New Collection With {.Type = CollectionType.Vehicles}
                Items.Add(colType.ToString, c)
            Else
                c = Items.Item(colType.ToString)
            End If
            c.Parent = Me
            c.ReadXML(xcol)
        Next

    End Sub

#End Region

End Class
