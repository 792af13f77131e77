' Wraps one Vehicle model as a tree leaf. It exposes the vehicle and its name and is excluded
' whenever its parent is excluded.
Imports ZENLELIX.Core.UI

Friend Class VehicleViewModel : Inherits TreeItemViewModel

#Region " Fields "

  Private _Vehicle As Vehicle

#End Region

#Region " Constructors "

  Friend Sub New(ByVal vehicle As Vehicle, ByVal parent As ITreeItem)
    If vehicle Is Nothing Then Throw New ArgumentNullException("vehicle")
    _Vehicle = vehicle
    Me.Parent = parent
  End Sub

#End Region

#Region " Properties "

  Friend ReadOnly Property Vehicle As Vehicle
    Get
      Return _Vehicle
    End Get
  End Property

  Public Overrides Property Name As String
    Get
      Return _Vehicle.Name
    End Get
    Set(ByVal value As String)
      SetProperty(_Vehicle.Name, value, "Name")
    End Set
  End Property

  Friend Overrides ReadOnly Property FilterPredicate As Predicate(Of FilterData)
    Get
      Return AddressOf Filter
    End Get
  End Property

#End Region

#Region " Private Methods "

  Private Function Filter(ByVal filterData As FilterData) As Boolean
    ' The result copies the parent's IsFilteredOut flag, so Parent must be set before filtering.
    If Parent.IsFilteredOut Then
      Return True
    Else
      Return False
    End If
  End Function

#End Region

End Class
