Imports System.ComponentModel

Namespace Global.ZENLELIX.Core.UI

  ''' <summary>
  ''' Reads enum members from the text of library files and names them by their descriptions.
  ''' </summary>
  Public NotInheritable Class EnumHelper

    ''' <summary>
    ''' Returns the member whose name or Description equals text, ignoring case; otherwise
    ''' defaultValue.
    ''' </summary>
    Public Shared Function GetEnumFromString(Of T As Structure)(ByVal text As String, ByVal defaultValue As T) As T
      For Each value As [Enum] In [Enum].GetValues(GetType(T))
        If String.Equals(value.ToString(), text, StringComparison.OrdinalIgnoreCase) OrElse
           String.Equals(Description(value), text, StringComparison.OrdinalIgnoreCase) Then
          Return CType(CObj(value), T)
        End If
      Next
      Return defaultValue
    End Function

    ''' <summary>
    ''' Returns the member's DescriptionAttribute text, or its name when it has none.
    ''' </summary>
    Public Shared Function Description(ByVal value As [Enum]) As String
      Dim field = value.GetType().GetField(value.ToString())
      Dim attribute = If(field Is Nothing, Nothing, CType(System.Attribute.GetCustomAttribute(field, GetType(DescriptionAttribute)), DescriptionAttribute))
      Return If(attribute Is Nothing, value.ToString(), attribute.Description)
    End Function

  End Class

End Namespace
