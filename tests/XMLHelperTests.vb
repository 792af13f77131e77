Imports Xunit

Public Class XMLHelperTests

    ''' <summary>
    ''' Region R, standard S, holding three sections. Section numbers each dimension 1, 2, 3 and so
    ''' on in schema order, and swaps in the given total depth.
    ''' </summary>
    Private Shared Function Sections(depthOfI1 As Double) As XElement
        ' I1 names its own mm length unit and carries a properties block. U1 and BT1 carry only
        ' their depths.
        Return LibraryElement("R", "S", New XElement(Ns + "frameSectionCollection",
            Section("concretePrecastI", "I1", depthOfI1, New XAttribute("lengthUnit", "mm"),
                    <properties xmlns="http://www.alrirex.com"><area>0.5</area><inertia33>0.1</inertia33><shearArea2>0.2</shearArea2></properties>),
            Section("concretePrecastU", "U1", 50),
            Section("concretePrecastBulbTee", "BT1", 60)))
    End Function

    Private Shared Function FrameSections(library As Library) As ILibraryItem
        ' The collection is keyed by the name of its CollectionType member.
        Return library.Items("R").Items("S").Items("FrameSections")
    End Function

    <Fact>
    Public Sub ReadFilesInFolders_ReadsSectionsAndVehiclesOfEveryFileIntoOneLibrary()
        Dim sectionsFile = Sections(40)
        ' A force unit set on the region overrides the library's kN for everything below it.
        sectionsFile.Element(Ns + "region").SetAttributeValue("forceUnit", "kip")
        Dim vehiclesFile = LibraryElement("R2", "S2",
            <vehicleCollection xmlns="http://www.alrirex.com">
                <vehicle name="V1">
                    <settings>
                        <designType>Vehicle Fatigue</designType>
                        <usage><allOther>false</allOther></usage>
                        <location><exteriorEdge>0.6</exteriorEdge></location>
                        <centerOfGravity><heightAxleLoads>1.8</heightAxleLoads></centerOfGravity>
                    </settings>
                    <loads>
                        <leading><uniform>9</uniform></leading>
                        <fixedLength minDistance="4.3"><axle>145</axle></fixedLength>
                    </loads>
                </vehicle>
            </vehicleCollection>)
        ' Both files go into one folder, so a single folder read has to load both.
        Dim folder = WriteFolder(("Sections.XML", sectionsFile), ("Vehicles.XML", vehiclesFile))

        Dim library = New XMLHelper().ReadFilesInFolders({folder})

        ' Each file brings its own region, and both end up in the same library.
        Assert.Equal({"R", "R2"}, library.Items.Keys.OrderBy(Function(k) k))
        Dim i1 = Assert.IsType(Of PrecastI)(FrameSections(library).Items("I1"))
        Assert.Equal({1.0, 40, 14, 0.5, 0.1, 0.2}, {i1.TopFlangeWidth, i1.TotalDepth, i1.WebThicknessBottom, i1.Area, i1.Inertia33, i1.ShearArea2})
        ' Source holds the bare file name, without its folder.
        Assert.Equal("Sections.XML", i1.Source)
        Assert.Equal(LengthUnit.Millimeter, i1.LengthUnits)
        Assert.Equal(ForceUnit.Kip, i1.ForceUnits)
        Dim u1 = Assert.IsType(Of PrecastU)(FrameSections(library).Items("U1"))
        ' webThickness is the 13th of the 13 U dimensions, so 13.
        Assert.Equal({50.0, 13}, {u1.TotalDepth, u1.WebThickness})
        ' U1 names no unit, so it takes the library's, not the one of the section before it.
        Assert.Equal(LengthUnit.Meter, u1.LengthUnits)
        Dim bulbTee = Assert.IsType(Of PrecastBulbTee)(FrameSections(library).Items("BT1"))
        Assert.Equal({60.0, 12}, {bulbTee.TotalDepth, bulbTee.BottomFlangeChamfer})

        Dim v1 = Assert.IsType(Of Vehicle)(library.Items("R2").Items("S2").Items("Vehicles").Items("V1"))
        ' Region R2 names no force unit, so the vehicle keeps the library's kN.
        Assert.Equal(ForceUnit.Kilonewton, v1.ForceUnits)
        Assert.Equal(VehicleDesignType.VehicleFatigue, v1.Settings.DesignType)
        Assert.False(v1.Settings.UsageAllOther)
        ' The file sets only allOther, and this usage flag, which is not named, reads True.
        Assert.True(v1.Settings.UsageInteriorVerticalSupportForces)
        Assert.Equal({0.6, 1.8}, {v1.Settings.LaneExteriorEdge, v1.Settings.HeightAxleLoads})
        Assert.Equal({VehicleLoadType.LeadingLoad, VehicleLoadType.FixedLength}, v1.Loads.Select(Function(l) l.LengthType))
        Assert.Equal({9.0, 4.3, 145}, {v1.Loads(0).UniformLoad, v1.Loads(1).MinDistance, v1.Loads(1).AxleLoad})
    End Sub

    <Fact>
    Public Sub ReadFilesInFolders_LaterFolderMergesIntoRegionAndReplacesSection()
        Dim first = WriteFolder(("Sections.XML", Sections(40)))
        ' The second folder repeats region R and standard S with an I1 whose depth is 99.
        Dim second = WriteFolder(("More.XML", LibraryElement("R", "S", New XElement(Ns + "frameSectionCollection", Section("concretePrecastI", "I1", 99)))))
        ' A folder that does not exist, placed between the two, is skipped instead of stopping the
        ' read.
        Dim missing = IO.Path.Combine(first, "missing")

        Dim library = New XMLHelper().ReadFilesInFolders({first, missing, second})

        ' The second folder's R merges into the first one rather than adding a second region.
        Assert.Single(library.Items)
        ' BT1 and U1 survive from the first folder, while I1 is replaced.
        Assert.Equal({"BT1", "I1", "U1"}, FrameSections(library).Items.Keys.OrderBy(Function(k) k))
        Dim i1 = CType(FrameSections(library).Items("I1"), PrecastI)
        Assert.Equal(99, i1.TotalDepth)
        ' Source follows the replacing file.
        Assert.Equal("More.XML", i1.Source)
        ' Given only a folder that does not exist, the read returns Nothing.
        Assert.Null(New XMLHelper().ReadFilesInFolders({missing}))
    End Sub

    ''' <summary>
    ''' On Linux MsgBox throws PlatformNotSupportedException: that is how a refused file shows here.
    ''' </summary>
    <Theory>
    <InlineData("misspelt")>
    <InlineData("notANumber")>
    <InlineData("notWellFormed")>
    Public Sub ReadFilesInFolders_RefusesFileThatFailsTheSchemaOrIsNotWellFormed(fault As String)
        Dim file = Sections(40)
        If fault = "misspelt" Then
            ' Renaming properties to an element the schema does not know fails validation.
            file.Descendants(Ns + "properties").Single().Name = Ns + "propertys"
        ElseIf fault = "notANumber" Then
            ' A totalDepth that is not a number fails the schema's type check, even though the
            ' file is well-formed.
            file.Descendants(Ns + "totalDepth").First().Value = "deep"
        End If
        Dim folder = WriteFolder(("Bad.XML", file))
        ' Text appended after the root element makes the file no longer well-formed XML.
        If fault = "notWellFormed" Then IO.File.AppendAllText(IO.Path.Combine(folder, "Bad.XML"), "<library>")

        ' All three faults end in the message box instead of in a returned library.
        Assert.Throws(Of PlatformNotSupportedException)(Function() New XMLHelper().ReadFilesInFolders({folder}))
    End Sub

End Class
