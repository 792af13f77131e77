Imports System.Windows

''' <summary>
''' The Quick Add Frame Sections dialog. The host sets its DataContext to a
''' QuickAddFrameSectionsViewModel before showing it.
''' </summary>
Public Class QuickAddFrameSections

    ''' <summary>
    ''' Only a section has a shape to draw, so any other node leaves the view model with no item.
    ''' </summary>
    Private Sub Tree_SelectedItemChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object))
        CType(DataContext, QuickAddFrameSectionsViewModel).SelectedItem = TryCast(e.NewValue, FrameSectionViewModel)
    End Sub

End Class
