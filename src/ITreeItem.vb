Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace Global.ZENLELIX.Core.UI

  ''' <summary>
  ''' A node of the library tree that the Quick Add dialogs show, filter and select.
  ''' </summary>
  Public Interface ITreeItem

    Property Name As String
    Property Parent As ITreeItem
    ReadOnly Property Children As ObservableCollection(Of ITreeItem)
    ReadOnly Property UnfilteredItems As ICollectionView
    ReadOnly Property FilteredItems As ICollectionView
    Property IsFilteredOut As Boolean
    Property IsSelected As Boolean?
    ''' <summary>
    ''' Returns True when the node is to be hidden for the given filter.
    ''' </summary>
    ReadOnly Property FilterPredicate As Predicate(Of ZENLELIX.Core.Libraries.FilterData)

    Sub SetItemSelected(ByVal value As Boolean?, ByVal updateChildren As Boolean, ByVal updateParent As Boolean)
    Sub VerifyItemSelectedState()

  End Interface

End Namespace
