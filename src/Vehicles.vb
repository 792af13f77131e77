Imports System.Xml.XPath

Partial Public Class Vehicles

#Region "Class Properties"

#End Region

End Class
