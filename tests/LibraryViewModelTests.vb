Imports Xunit
Imports ZENLELIX.Core.UI

''' <summary>
''' The display mode is shared, so the tree tests stay in this one class, which xunit runs in turn.
''' </summary>
Public Class LibraryViewModelTests

    ''' <summary>
    ''' Wraps the given section elements in a frameSectionCollection element in the test namespace.
    ''' </summary>
    Private Shared Function Sections(ParamArray items As XElement()) As XElement
        Return New XElement(Ns + "frameSectionCollection", items)
    End Function

    ''' <summary>
    ''' Builds two regions. R1 has standard S1, with sections I1, U1 and I2 and vehicles V1 and V2,
    ''' and standard S2, with bulb tees BT1 and BT2. R2 has S3, which holds only BT3.
    ''' </summary>
    Private Shared Function BuildTree(mode As LibraryDisplayMode) As LibraryViewModel
        Dim library = New Library()
        library.ReadXML(
            New XElement(Ns + "library", New XAttribute("lengthUnit", "m"), New XAttribute("forceUnit", "kN"),
                New XElement(Ns + "region", New XAttribute("name", "R1"),
                    New XElement(Ns + "standard", New XAttribute("name", "S1"),
                        Sections(Section("concretePrecastI", "I1", 1), Section("concretePrecastU", "U1", 1), Section("concretePrecastI", "I2", 1)),
                        <vehicleCollection xmlns="http://www.alrirex.com"><vehicle name="V1"/><vehicle name="V2"/></vehicleCollection>),
                    New XElement(Ns + "standard", New XAttribute("name", "S2"),
                        Sections(Section("concretePrecastBulbTee", "BT1", 1), Section("concretePrecastBulbTee", "BT2", 1)))),
                New XElement(Ns + "region", New XAttribute("name", "R2"),
                    New XElement(Ns + "standard", New XAttribute("name", "S3"), Sections(Section("concretePrecastBulbTee", "BT3", 1))))))
        ' DisplayMode is shared, so it is set before the view model is constructed. Tests that
        ' change it must not run side by side.
        LibraryViewModel.DisplayMode = mode
        Return New LibraryViewModel(library)
    End Function

    ''' <summary>
    ''' Names of the direct children only, in collection order.
    ''' </summary>
    Private Shared Function Names(item As ITreeItem) As String()
        Return item.Children.Select(Function(c) c.Name).ToArray()
    End Function

    <Fact>
    Public Sub FrameSectionsTree_RegionsStandardsTypeGroupsSections()
        Dim tree = BuildTree(LibraryDisplayMode.FrameSections)

        ' The root starts with an "All" placeholder, followed by the regions in file order. The
        ' placeholder's only child is another "All".
        Assert.Equal({"All", "R1", "R2"}, Names(tree))
        Assert.Equal({"All"}, Names(tree.Children(0)))
        Dim r1 = tree.Children(1)
        Assert.Equal({"All", "S1", "S2"}, Names(r1))
        Assert.Equal({"Precast I", "Precast U"}, Names(r1.Children(1)))
        Assert.Equal({"I1", "I2"}, Names(r1.Children(1).Children(0)))
        Assert.Equal({"Precast Bulb Tee"}, Names(r1.Children(2)))
        ' Children(1) of S2's only group is BT2. Its Parent is the type group, not the standard.
        Dim section = Assert.IsType(Of FrameSectionViewModel)(r1.Children(2).Children(0).Children(1))
        Assert.Equal(FrameSectionType.PrecastBulbTee, section.Type)
        Assert.Same(r1.Children(2).Children(0), section.Parent)
    End Sub

    <Fact>
    Public Sub VehiclesTree_StandardsHoldTheirVehicles()
        Dim tree = BuildTree(LibraryDisplayMode.Vehicles)

        Dim r1 = tree.Children(1)
        Assert.Equal({"All", "S1", "S2"}, Names(r1))
        ' In Vehicles mode, vehicles hang directly under their standard, with no type group
        ' between them.
        Assert.Equal({"V1", "V2"}, Names(r1.Children(1)))
        Assert.IsType(Of VehicleViewModel)(r1.Children(1).Children(0))
        ' S2 holds only sections, so in this mode it shows no children at all.
        Assert.Empty(r1.Children(2).Children)
    End Sub

    <Fact>
    Public Sub Selection_ParentsFollowTheirChildren()
        Dim tree = BuildTree(LibraryDisplayMode.FrameSections)
        Dim r1 = tree.Children(1)
        Dim s2 = r1.Children(2)
        Dim bulbTees = s2.Children(0)

        ' With one of the two bulb tees checked, both the group and the standard turn
        ' indeterminate (Nothing).
        bulbTees.Children(0).IsSelected = True
        Assert.Null(bulbTees.IsSelected)
        Assert.Null(s2.IsSelected)

        ' With both bulb tees checked, the group and S2 become True. R1 stays indeterminate
        ' because S1's sections are still unchecked.
        bulbTees.Children(1).IsSelected = True
        Assert.True(bulbTees.IsSelected)
        Assert.True(s2.IsSelected)
        Assert.Null(r1.IsSelected)

        ' The region's "All" placeholder stays unchecked and is not counted.
        Dim r2 = tree.Children(2)
        ' Checks BT3, the only section of S3, which is R2's only standard.
        r2.Children(1).Children(0).Children(0).IsSelected = True
        Assert.False(r2.Children(0).IsSelected)
        Assert.True(r2.IsSelected)

        ' Unchecking a region pushes False down through every standard and group to each section.
        r1.IsSelected = False
        Assert.False(bulbTees.Children(0).IsSelected)
        Assert.False(s2.IsSelected)
    End Sub

    <Fact>
    Public Sub Filters_HideRegionsAndStandardsUnlessAllOrSameName()
        Dim tree = BuildTree(LibraryDisplayMode.FrameSections)
        Dim r1 = tree.Children(1)
        Dim filter = New FilterData()
        ' FilterPredicate returns True when a node is to be hidden.
        Dim hidden = Function(item As ITreeItem) item.FilterPredicate.Invoke(filter)

        ' A fresh FilterData hides only the "All" placeholders, at the root and inside a region.
        Assert.Equal({True, False, False}, tree.Children.Select(Function(r) hidden(r)))
        Assert.Equal({True, False, False}, r1.Children.Select(Function(s) hidden(s)))

        filter.SelectedRegionName = "R1"
        filter.SelectedStandardName = "S2"
        ' Choosing R1 hides R2, while the root's "All" node stays hidden.
        Assert.Equal({True, False, True}, tree.Children.Select(Function(r) hidden(r)))
        ' Inside R1, S1 is hidden because its name differs from the chosen S2.
        Assert.Equal({True, True, False}, r1.Children.Select(Function(s) hidden(s)))
    End Sub

End Class
