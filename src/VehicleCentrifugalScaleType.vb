''' <summary>
''' What the centrifugal scale value holds: a velocity (v squared over g) or a length.
''' </summary>
Public Enum VehicleCentrifugalScaleType
    Velocity2OverG
    Length
End Enum
