Imports System.Xml.XPath
Partial Public Class Vehicles


End Class
