Imports System.Xml.XPath
Imports ZENLELIX.Core.UI.Utilities

Partial Public Class Vehicles

#Region "Vehicle Loading Class section"

    Public Class VehicleLoading

        '''''''''''''''''''''''''''''''''''''
        'These values are set in the Vehicles class as a read only field
        'These values are set when parsing out the loading
        Public Scale As Double


        ''' <summary>
        ''' Nothing until assigned; this class creates no list, so readers must check it before use.
        ''' </summary>
        Public Loadings As List(Of VehicleLoad)


    End Class


#End Region

End Class
