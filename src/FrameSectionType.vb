Imports System.ComponentModel

''' <summary>
''' The girder shapes. The Description names the section group in the tree.
''' </summary>
Public Enum FrameSectionType
    <Description("Precast I")> PrecastI
    <Description("Precast U")> PrecastU
    <Description("Precast Bulb Tee")> PrecastBulbTee
End Enum
