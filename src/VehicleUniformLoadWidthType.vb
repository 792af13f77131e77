''' <summary>
''' How wide a uniform load is across the lane.
''' </summary>
Public Enum VehicleUniformLoadWidthType
    Zero
    Fixed
    Lane
End Enum
