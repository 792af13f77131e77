''' <summary>
''' Shared delegate slot that returns a translation for given text and node.
''' </summary>
Public Class CallBackDefinitions

    Public Delegate Function CallBackGetTranslation(text As String, node As String) As String
    Public Shared GetTranslation As CallBackGetTranslation
End Class
