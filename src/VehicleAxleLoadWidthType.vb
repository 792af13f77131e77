''' <summary>
''' How an axle load is spread across the lane.
''' </summary>
Public Enum VehicleAxleLoadWidthType
    OnePoint
    TwoPoints
    FourPoints
    FixedWidthLine
    LaneWidthLine
End Enum
