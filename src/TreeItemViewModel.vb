' Serves as the base for every node of the library tree, holding the child list, parent link,
' filter flag and a three-state selection. Selection flows down through SetItemSelected and back
' up through VerifyItemSelectedState, which folds the children's states into the parent's.
' Changing IsFilteredOut refreshes the parent's FilteredItems view so visibility updates.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Data

Imports ZENLELIX.Core.UI

Public MustInherit Class TreeItemViewModel : Inherits ViewModelBase : Implements ITreeItem

#Region " Fields "

  Protected _Children As ObservableCollection(Of ITreeItem)
  Private _UnfilteredItems As ICollectionView
  Private _FilteredItems As ICollectionView
  Private _Parent As ITreeItem
  Private _IsFilteredOut As Boolean
  ''' <summary>
  ''' Nothing marks a partly selected node.
  ''' </summary>
  Protected _IsSelected As Boolean? = False

#End Region

#Region " Constructors "

  Friend Sub New()
  End Sub

#End Region

#Region " Methods "

  Friend Overridable Sub SetItemSelected(ByVal value As Boolean?, ByVal updateChildren As Boolean, ByVal updateParent As Boolean) Implements ITreeItem.SetItemSelected

    ' With Boolean? operands this comparison yields Nothing when either side is Nothing, which
    ' counts as not equal. So changes to or from the indeterminate state always go on.
    If value = _IsSelected Then Return

    _IsSelected = value

    ' An indeterminate value is not pushed down. Children are told not to notify this node, so the
    ' parent check below runs once instead of once per child.
    If updateChildren AndAlso _IsSelected.HasValue AndAlso _Children IsNot Nothing Then
      For Each child In _Children
        child.SetItemSelected(value, True, False)
      Next
    End If

    If updateParent AndAlso Parent IsNot Nothing Then
      Parent.VerifyItemSelectedState()
    End If

    OnPropertyChanged("IsSelected")

  End Sub

  Friend Overridable Sub VerifyItemSelectedState() Implements ITreeItem.VerifyItemSelectedState
    Dim state As Boolean? = Nothing

    Dim i As Integer = 0
    If _Children IsNot Nothing Then
      ' A region's index 0 is the All placeholder standard, so it is left out of the combined
      ' state.
      If Me.GetType Is GetType(RegionViewModel) Then
        i = 1
      End If
      For x = i To _Children.Count - 1
        Dim value = _Children(x).IsSelected

        ' Children True, True give True. True, False give Nothing at the second child, and the
        ' loop stops there. With no children to compare, state stays Nothing.
        If x = i Then
          state = value
        ElseIf Not Nullable.Equals(state, value) Then
          state = Nothing
          Exit For
        End If
      Next
      SetItemSelected(state, False, True)
    End If

  End Sub

#End Region

#Region " Properties "

  Public MustOverride Property Name As String Implements ITreeItem.Name
  Friend MustOverride ReadOnly Property FilterPredicate As Predicate(Of FilterData) Implements ITreeItem.FilterPredicate

  Friend ReadOnly Property Children As ObservableCollection(Of ITreeItem) Implements ITreeItem.Children
    Get
      If _Children Is Nothing Then
        _Children = New ObservableCollection(Of ITreeItem)
      End If
      Return _Children
    End Get
  End Property

  Public ReadOnly Property UnfilteredItems As ICollectionView Implements ITreeItem.UnfilteredItems
    Get
      If _UnfilteredItems Is Nothing Then
        ' GetDefaultView returns the one default view of this collection, and caching keeps it
        ' tied to the list Children held at first read.
        _UnfilteredItems = CollectionViewSource.GetDefaultView(Children)
      End If
      Return _UnfilteredItems
    End Get
  End Property

  Public ReadOnly Property FilteredItems As ICollectionView Implements ITreeItem.FilteredItems
    Get
      If _FilteredItems Is Nothing OrElse _FilteredItems.SourceCollection Is Nothing Then
        ' A separate CollectionViewSource gives a view apart from the default one, so this filter
        ' leaves UnfilteredItems untouched.
        Dim cvs = New CollectionViewSource With {.Source = Children}
        _FilteredItems = cvs.View
        If _FilteredItems.CanFilter Then
          _FilteredItems.Filter = Function(i) Not CType(i, ITreeItem).IsFilteredOut
        End If
      End If
      Return _FilteredItems
    End Get
  End Property

  Public Property Parent As ITreeItem Implements ITreeItem.Parent
    Get
      Return _Parent
    End Get
    Set(ByVal value As ITreeItem)
      SetProperty(_Parent, value, "Parent")
    End Set
  End Property

  Friend Property IsFilteredOut As Boolean Implements ITreeItem.IsFilteredOut
    Get
      Return _IsFilteredOut
    End Get
    Set(ByVal value As Boolean)
      If SetProperty(_IsFilteredOut, value, "IsFilteredOut") Then
        ' The parent refreshes only on a real change, and its filter then re-reads this flag.
        If _Parent IsNot Nothing Then _Parent.FilteredItems.Refresh()
      End If
    End Set
  End Property

  Public Property IsSelected As Boolean? Implements ITreeItem.IsSelected
    Get
      Return _IsSelected
    End Get
    Set(ByVal value As Boolean?)
      SetItemSelected(value, True, True)
    End Set
  End Property

#End Region

End Class
