Imports System.ComponentModel

Namespace Global.ZENLELIX.Core.UI

  ''' <summary>
  ''' Base of every view model: raises PropertyChanged for the view.
  ''' </summary>
  Public MustInherit Class ViewModelBase : Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Stores value in field and raises PropertyChanged; returns False, raising nothing, when the
    ''' value is unchanged.
    ''' </summary>
    Protected Function SetProperty(Of T)(ByRef field As T, ByVal value As T, ByVal propertyName As String) As Boolean
      If EqualityComparer(Of T).Default.Equals(field, value) Then Return False
      field = value
      OnPropertyChanged(propertyName)
      Return True
    End Function

    Protected Sub OnPropertyChanged(ByVal propertyName As String)
      RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

  End Class

End Namespace
