Imports System.ComponentModel

''' <summary>
''' Length units a library file may name, by member name or by the symbol in its Description.
''' </summary>
Public Enum LengthUnit
    NotApplicable
    <Description("mm")> Millimeter
    <Description("cm")> Centimeter
    <Description("m")> Meter
    <Description("in")> Inch
    <Description("ft")> Foot
End Enum
