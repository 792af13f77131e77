Imports System.IO

''' <summary>
''' Builds small library files and elements for the tests.
''' </summary>
Friend Module TestLibrary

    Friend ReadOnly Ns As XNamespace = "http://www.alrirex.com"

    Private ReadOnly IDimensions As String() = {"topFlangeWidth", "bottomFlangeWidth", "topFlangeInnerFilletWidth", "bottomFlangeInnerFilletWidth", "totalDepth", "topFlangeDepth", "topFlangeInnerFilletDepth", "topFlangeOuterFilletDepth", "bottomFlangeDepth", "bottomFlangeInnerFilletDepth", "bottomFlangeOuterFilletDepth", "bottomFlangeChamfer", "webThicknessTop", "webThicknessBottom"}
    Private ReadOnly UDimensions As String() = {"topFlangeWidth", "bottomFlangeWidth", "topFlangeInnerFilletWidth", "topFlangeOuterFilletWidth", "bottomFlangeFilletWidth", "totalDepth", "topFlangeDepthInner", "topFlangeDepthOuter", "topFlangeInnerFilletDepth", "topFlangeOuterFilletDepth", "bottomFlangeDepth", "bottomFlangeFilletDepth", "webThickness"}

    ''' <summary>
    ''' A section element of the given kind whose dimensions are 1, 2, 3 ... in schema order, with
    ''' totalDepth replaced by the given depth.
    ''' </summary>
    Friend Function Section(kind As String, name As String, totalDepth As Double, ParamArray content As Object()) As XElement
        Dim names = If(kind = "concretePrecastU", UDimensions, IDimensions)
        Dim dimensions = New XElement(Ns + "dimensions", names.Select(Function(n, i) New XElement(Ns + n, If(n = "totalDepth", totalDepth, i + 1))))
        Return New XElement(Ns + kind, New XAttribute("name", name), dimensions, content)
    End Function

    ''' <summary>
    ''' A library element in meters and kilonewtons holding one region and one standard.
    ''' </summary>
    Friend Function LibraryElement(region As String, standard As String, ParamArray collections As Object()) As XElement
        Return New XElement(Ns + "library", New XAttribute("lengthUnit", "m"), New XAttribute("forceUnit", "kN"),
                            New XElement(Ns + "region", New XAttribute("name", region),
                                         New XElement(Ns + "standard", New XAttribute("name", standard), collections)))
    End Function

    ''' <summary>
    ''' Writes each element to a file of its own in a new folder, and returns the folder.
    ''' </summary>
    Friend Function WriteFolder(ParamArray files As (Name As String, Content As XElement)()) As String
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        For Each file In files
            file.Content.Save(Path.Combine(folder, file.Name))
        Next
        Return folder
    End Function

End Module
