' Gathers the frame sections of one type under a display name. CollectionViewModel or
' StandardViewModel creates it, and it adopts the given sections as children. It hides itself when
' the node above the grouping level is filtered out.
Imports System.Collections.ObjectModel

Imports ZENLELIX.Core.UI

Friend Class FrameSectionGroupViewModel : Inherits TreeItemViewModel

#Region " Fields "

  Private _Name As String

#End Region

#Region " Constructors "

  Friend Sub New()
    _Children = New ObservableCollection(Of ITreeItem)
  End Sub

  Friend Sub New(ByVal name As String, ByVal sections As IEnumerable(Of FrameSectionViewModel), ByVal parent As ITreeItem)
    Me.New()
    Me.Name = name
    If sections IsNot Nothing Then
      For Each section In sections
        ' Sections arrive with no parent, so the group claims them here; their own Filter reads
        ' this parent.
        section.Parent = Me
        _Children.Add(section)
      Next
    End If
    Me.Parent = parent
  End Sub

#End Region

#Region " Properties "

  Public Overrides Property Name As String
    Get
      Return _Name
    End Get
    Set(ByVal value As String)
      SetProperty(_Name, value, "Name")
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
    ' In All mode the group sits under a CollectionViewModel, so the standard is two levels up. In
    ' FrameSections mode the group hangs straight under the standard.
    If LibraryViewModel.DisplayMode = LibraryDisplayMode.All Then
      If Parent.Parent.IsFilteredOut Then Return True
    Else
      If Parent.IsFilteredOut Then Return True
    End If
    Return False
  End Function

#End Region

End Class
