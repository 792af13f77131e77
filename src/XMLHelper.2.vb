Imports System.Globalization
Imports System.Windows.Markup

''' <summary>
''' XML namespace and parsing helper class
''' </summary>
Friend Class XMLHelper

    Public Const XMLNamespace As String = _
                "http://www.schemas.example/schemas/ZENLELIX-SpBridge/1.0/ZENLELIX_Advanced_Bridge_Geometry.xsd"

    Public Shared Function ConvertDoubleToString(ByVal item As Double?) As String

        ' Nothing becomes 0, so a missing value is written as "0".
        Dim itemValue As Double = item.GetValueOrDefault
        Return itemValue.ToString(CultureInfo.InvariantCulture)

    End Function

    Public Shared Function ConvertStringToDouble(ByVal item As String) As Double

        ' Invariant culture means "1.5" reads as 1.5 on any locale, but "1,5" reads as 15, since
        ' comma is the group separator.
        Return Double.Parse(item, CultureInfo.InvariantCulture)

    End Function

End Class
