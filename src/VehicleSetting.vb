Imports System.Xml.XPath

''' <summary>
''' Settings for a vehicle definition
''' </summary>
''' <remarks></remarks>
Public Class VehicleSetting
#Region "Properties"
    'internal and private to CalculationSettings
    Friend Penalty As Integer 'Penalty for negative/positive combinations The larger the number the bigger the penalty.  This value is a positive integer value.
#End Region


End Class
