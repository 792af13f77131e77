Imports System.ComponentModel

''' <summary>
''' The kinds of collection a standard holds. The Description names the collection.
''' </summary>
Public Enum CollectionType
    <Description("Frame Sections")> FrameSections
    <Description("Materials")> Materials
    <Description("Vehicles")> Vehicles
End Enum
