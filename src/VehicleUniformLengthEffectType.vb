''' <summary>
''' The length effect applied to uniform loads.
''' </summary>
Public Enum VehicleUniformLengthEffectType
    None
    AASHTOImpact
    BD3701
    User
End Enum
