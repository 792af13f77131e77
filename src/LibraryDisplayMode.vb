''' <summary>
''' Which collections the library tree shows.
''' </summary>
Public Enum LibraryDisplayMode
    All
    FrameSections
    Vehicles
    Materials
End Enum
