Imports System.ComponentModel

''' <summary>
''' Force units a library file may name, by member name or by the symbol in its Description.
''' </summary>
Public Enum ForceUnit
    NotApplicable
    <Description("N")> Newton
    <Description("kN")> Kilonewton
    <Description("lb")> Pound
    <Description("kip")> Kip
End Enum
