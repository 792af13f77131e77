Imports System.Xml.Linq

''' <summary>
''' One node of a library read from XML: library, region, standard, collection or item.
''' </summary>
Public Interface ILibraryItem

    Property Name As String
    Property Source As String
    Property LengthUnits As LengthUnit?
    Property ForceUnits As ForceUnit?
    Property Parent As ILibraryItem
    ReadOnly Property Items As Dictionary(Of String, ILibraryItem)

    Sub ReadXML(ByVal element As XElement)

End Interface
