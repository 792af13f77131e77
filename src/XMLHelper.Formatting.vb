Imports System.Globalization
Imports System.Windows.Markup

''' <summary>
''' XML namespace and parsing helper class
''' </summary>
Partial Public Class XMLHelper

    Public Shared Function ConvertDoubleToString(ByVal item As Double?) As String

        ' Nothing becomes 0, so a missing value is written as "0".
        Return item.GetValueOrDefault().ToString(CultureInfo.InvariantCulture)

    End Function

End Class
