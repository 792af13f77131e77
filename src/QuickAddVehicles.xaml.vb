Imports System.Windows

''' <summary>
''' The Quick Add Vehicles dialog. The host sets its DataContext to a QuickAddVehiclesViewModel
''' before showing it.
''' </summary>
Public Class QuickAddVehicles

    ''' <summary>
    ''' Only a vehicle has loads to draw, so any other node leaves the view model with no item.
    ''' </summary>
    Private Sub Tree_SelectedItemChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object))
        CType(DataContext, QuickAddVehiclesViewModel).SelectedItem = TryCast(e.NewValue, VehicleViewModel)
    End Sub

End Class
