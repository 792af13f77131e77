''' <summary>
''' The design use of a vehicle.
''' </summary>
Public Enum VehicleDesignType
    VehicleLive
    PermitVehicleLive
    VehicleFatigue
    PermitVehicleFatigue
    VehicleDeflection
    EuroLoadModel1Characteristic
    EuroLoadModel1Frequent
    EuroLoadModel2
    EuroLoadModel3
    EuroLoadModel4
    Impact
    Centrifugal
    Braking
    PedestrianLive
    Other
End Enum
