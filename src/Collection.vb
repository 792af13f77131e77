''' <summary>
''' Fills a library collection from one XML element. Collection-wide unit attributes are read first,
''' then Name is taken from EnumHelper.Description of Type, so Type must be assigned before ReadXML
''' is called. Each child element becomes a library item chosen by Type and, for frame sections, by
''' the child's namespaced element name. Every created item gets its name, the file name in
''' XMLHelper.CurrentLibraryBeingImported as Source, its own units and this collection as Parent. It
''' is then stored in Items keyed by name and reads the rest of its own element.
''' </summary>
Friend Class Collection
    Inherits LibraryItem

    Friend Sub New()
    End Sub

    Friend Property Type() As CollectionType

    Friend Overrides Sub ReadXML(element As System.Xml.Linq.XElement)

        ' Expanded-name prefix in the form {namespace}; appending a local name gives a string that
        ' compares equal to an XName only for elements in the library namespace.
        Dim xmlNameSpace = "{" & XMLHelper.XMLNamespace.NamespaceName & "}"

        Dim itemType As String

        'if attributes exist, read them
        For Each att In element.Attributes
            Select Case att.Name
                ' Attribute names are compared without a namespace, so only unqualified attributes
                ' match; NotApplicable is passed as the fallback value.
                Case "lengthUnit" : LengthUnits = ZENLELIX.Core.UI.EnumHelper.GetEnumFromString(att.Value, LengthUnit.NotApplicable)
                Case "forceUnit" : ForceUnits = ZENLELIX.Core.UI.EnumHelper.GetEnumFromString(att.Value, ForceUnit.NotApplicable)
            End Select
        Next

        Me.Name = ZENLELIX.Core.UI.EnumHelper.Description(Type)

        Select Case Type

            Case Libraries.CollectionType.FrameSections : itemType = "frameSection"
            Case Libraries.CollectionType.Materials : itemType = "material"
            Case Libraries.CollectionType.Vehicles : itemType = "vehicle"
            ' Any other Type leaves itemType empty, so no child elements are read.
            Case Else : itemType = String.Empty

        End Select

        'is the supplied element collection a defined collection type (talleys from the enum) in the library?
        If Not String.IsNullOrEmpty(itemType) Then

            'yes, enumerate through elements. Each element represents a library item collection item
            For Each item In element.Elements

                Dim frameSectionGeometry As FrameSection
                Dim vehicleItem As Vehicle
                ' An item with no name attribute is stored under the empty string, so several
                ' unnamed items replace one another.
                Dim libraryItemName = String.Empty
                ' Nullable so an item without its own unit attribute keeps Nothing instead of
                ' taking the collection's units.
                Dim lengthUnitsItem As LengthUnit? = Nothing
                Dim forceUnitsItem As ForceUnit? = Nothing

                'if attributes exist, get them
                For Each att In item.Attributes
                    Select Case att.Name
                        Case "name" : libraryItemName = att.Value
                        Case "lengthUnit" : lengthUnitsItem = ZENLELIX.Core.UI.EnumHelper.GetEnumFromString(att.Value, LengthUnit.NotApplicable)
                        Case "forceUnit" : forceUnitsItem = ZENLELIX.Core.UI.EnumHelper.GetEnumFromString(att.Value, ForceUnit.NotApplicable)
                    End Select
                Next

                Select Case Type

                    Case Libraries.CollectionType.FrameSections

                        Select Case item.Name

                            'concrete precast I sections
                            Case xmlNameSpace & "concretePrecastI"
                                frameSectionGeometry = New PrecastI()

                            'concrete precast U sections
                            Case xmlNameSpace & "concretePrecastU"
                                frameSectionGeometry = New PrecastU()

                            'concrete precast bulb tees sections
                            Case xmlNameSpace & "concretePrecastBulbTee"
                                frameSectionGeometry = New PrecastBulbTee()

                            ' Unrecognised frame-section element names yield Nothing and are
                            ' skipped.
                            Case Else
                                frameSectionGeometry = Nothing
                        End Select

                        If frameSectionGeometry IsNot Nothing Then

                            frameSectionGeometry.Name = libraryItemName
                            frameSectionGeometry.Source = XMLHelper.CurrentLibraryBeingImported
                            frameSectionGeometry.LengthUnits = lengthUnitsItem
                            frameSectionGeometry.ForceUnits = forceUnitsItem

                            ' Removing first lets a later item with the same name replace an
                            ' earlier one instead of Add throwing on the duplicate key, so the
                            ' last one read wins.
                            If Me.Items.ContainsKey(libraryItemName) Then Me.Items.Remove(libraryItemName)
                            Me.Items.Add(libraryItemName, frameSectionGeometry)

                            'set the parent
                            frameSectionGeometry.Parent = Me

                            frameSectionGeometry.ReadXML(item)

                        End If

                    Case Libraries.CollectionType.Vehicles

                        vehicleItem = New Vehicle

                        vehicleItem.Name = libraryItemName
                        vehicleItem.Source = XMLHelper.CurrentLibraryBeingImported
                        vehicleItem.LengthUnits = lengthUnitsItem
                        vehicleItem.ForceUnits = forceUnitsItem

                        If Me.Items.ContainsKey(libraryItemName) Then Me.Items.Remove(libraryItemName)
                        Me.Items.Add(libraryItemName, vehicleItem)

                        'set the parent
                        vehicleItem.Parent = Me

                        vehicleItem.ReadXML(item)

                End Select

            Next

        End If

    End Sub

End Class
