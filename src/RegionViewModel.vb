' Wraps one region as a tree node. Initialize turns each standard of the region into a
' StandardViewModel and puts a placeholder standard named All at index 0. TreeItemViewModel skips
' that index when it works out a region's combined selection state.
Imports System.Collections.ObjectModel

Imports ZENLELIX.Core.UI

Friend Class RegionViewModel : Inherits TreeItemViewModel

#Region " Fields "

  Private _Region As Region

#End Region

#Region " Constructors "

  Friend Sub New(ByVal region As Region, ByVal parent As ITreeItem)
    If region Is Nothing Then Throw New ArgumentNullException("region")
    _Region = region
    Me.Parent = parent
    Initialize()
  End Sub

#End Region

#Region " Methods "

  Friend Sub Initialize()
    _Children = New ObservableCollection(Of ITreeItem)(From x In _Region.Items Select New StandardViewModel(CType(x.Value, Standard), Me))
    _Children.Insert(0, New StandardViewModel(New Standard With {.Name = "All"}, Me))
  End Sub

#End Region

#Region " Properties "

  Public Overrides Property Name As String
    Get
      Return _Region.Name
    End Get
    Set(ByVal value As String)
      SetProperty(_Region.Name, value, "Name")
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
    ' For example, a region named Europe gives False when the selected region name is All or
    ' Europe, and True for any other name. The placeholder named All always gives True, and
    ' String.Compare here is case-sensitive.
    If Name = "All" Then
      Return True
    ElseIf filterData.SelectedRegionName = "All" OrElse
           String.Compare(filterData.SelectedRegionName, Name) = 0 Then
      Return False
    Else
      Return True
    End If
  End Function

  Friend Sub RaiseUnfilteredItemsChange()
    ' Callers use this to make bindings re-read UnfilteredItems after the children have changed.
    MyBase.OnPropertyChanged("UnfilteredItems")
  End Sub

#End Region

End Class
