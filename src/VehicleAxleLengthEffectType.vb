''' <summary>
''' The length effect applied to axle loads.
''' </summary>
Public Enum VehicleAxleLengthEffectType
    None
    AASHTOImpact
    JTGD62
    User
End Enum
