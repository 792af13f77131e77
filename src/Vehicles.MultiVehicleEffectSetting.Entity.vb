Imports System.Xml.XPath
Partial Public Class Vehicles


#Region "Vehicle Multiple Effect Settings Class Section"


#End Region


End Class
