' Declares a loading contract with one read-write flag, NegativeMomentAtSupports.
Imports System.Xml.XPath
Public Interface ILoading

    Property NegativeMomentAtSupports As Boolean

End Interface
