' Forms the root of the library tree, and its constructor builds the whole hierarchy at once. Each
' region becomes a RegionViewModel, whose constructor in turn builds standards and, below them,
' the items chosen by the shared DisplayMode. A placeholder region named All is placed first.
Imports System.Collections.ObjectModel

Imports ZENLELIX.Core.UI

Public Class LibraryViewModel : Inherits TreeItemViewModel

#Region " Fields "

  Private _Library As Library

  ''' <summary>
  ''' Every instance shares this value, and it is read while the tree is built. It must be set
  ''' before construction; setting it later does not rebuild existing nodes.
  ''' </summary>
  Private Shared _DisplayMode As LibraryDisplayMode

#End Region

#Region " Constructors "

  Friend Sub New(ByVal library As Library)
    If library Is Nothing Then Throw New ArgumentNullException("library")
    _Library = library
    Initialize()
  End Sub

#End Region

#Region " Methods "

  Friend Sub Initialize()
    _Children = New ObservableCollection(Of ITreeItem)(From x In _Library.Items Select New RegionViewModel(CType(x.Value, Region), Me))
    ' Index 0 holds the placeholder named All, and RegionViewModel.Filter returns True for it.
    _Children.Insert(0, New RegionViewModel(New Region With {.Name = "All"}, Me))
  End Sub

#End Region

#Region " Properties "

  Public Overrides Property Name As String
    Get
      Return _Library.Name
    End Get
    Set(ByVal value As String)
      SetProperty(_Library.Name, value, "Name")
    End Set
  End Property

  Friend Overrides ReadOnly Property FilterPredicate As Predicate(Of FilterData)
    Get
      Return AddressOf Filter
    End Get
  End Property

  Friend Shared Property DisplayMode As LibraryDisplayMode
    Get
      Return _DisplayMode
    End Get
    Set(ByVal value As LibraryDisplayMode)
      _DisplayMode = value
    End Set
  End Property

#End Region

#Region " Private Methods "

  Private Function Filter(ByVal filterData As FilterData) As Boolean
    ' The root is never excluded.
    Return False
  End Function

#End Region

End Class
