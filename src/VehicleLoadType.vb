''' <summary>
''' The kind of a vehicle load, from the element it is read from.
''' </summary>
Public Enum VehicleLoadType
    LeadingLoad
    FixedLength
    VariableLength
    TrailingLoad
    FloatingAxleMoments
    FloatingAxleOther
End Enum
