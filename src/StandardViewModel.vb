' Wraps one standard, and its children depend on LibraryViewModel.DisplayMode at construction
' time. In All mode each collection becomes a CollectionViewModel. In FrameSections mode the
' frame-section collection is grouped by type directly under this node, and in Vehicles mode
' vehicles become direct children. The filter hides the All placeholder and any standard whose
' region is hidden or whose name is not the selected one.
Imports System.Collections.ObjectModel

Imports ZENLELIX.Core.UI

Friend Class StandardViewModel : Inherits TreeItemViewModel

#Region " Fields "

  Private _Standard As Standard
  Private _FrameSectionsCollection As Collection
  Private _FrameSections As ObservableCollection(Of FrameSectionViewModel)

#End Region

#Region " Constructors "

  Friend Sub New(ByVal standard As Standard, ByVal parent As ITreeItem)
    If standard Is Nothing Then Throw New ArgumentNullException("standard")
    _Standard = standard
    Me.Parent = parent
    Initialize()
  End Sub

#End Region

#Region " Methods "

  Friend Sub Initialize()
    Select Case LibraryViewModel.DisplayMode
      Case LibraryDisplayMode.All
        _Children = New ObservableCollection(Of ITreeItem)(From x In _Standard.Items Select New CollectionViewModel(CType(x.Value, Collection), Me))

      Case LibraryDisplayMode.FrameSections
        ' The list is created first so CreateFrameSectionGroups has somewhere to add groups, even
        ' when the standard has no frame-section collection.
        _Children = New ObservableCollection(Of ITreeItem)
        ' Collections are keyed by the enum member's name, so the lookup key is
        ' CollectionType.FrameSections.ToString.
        If _Standard.Items.ContainsKey(CollectionType.FrameSections.ToString) Then
          _FrameSectionsCollection = CType(_Standard.Items.Item(CollectionType.FrameSections.ToString), Collection)
          _FrameSections = New ObservableCollection(Of FrameSectionViewModel)(From x In _FrameSectionsCollection.Items Select New FrameSectionViewModel(CType(x.Value, FrameSection), Nothing))
          CreateFrameSectionGroups()
        End If

      Case LibraryDisplayMode.Vehicles
        ' If there is no vehicle collection, _Children stays unset and the Children property
        ' supplies an empty list on first read.
        If _Standard.Items.ContainsKey(CollectionType.Vehicles.ToString) Then
          Dim vehiclesCollection = CType(_Standard.Items.Item(CollectionType.Vehicles.ToString), Collection)
          _Children = New ObservableCollection(Of ITreeItem)(From x In vehiclesCollection.Items Select New VehicleViewModel(CType(x.Value, Vehicle), Me))
        End If

      ' No children are built in Materials mode, so Children returns an empty list.
      Case LibraryDisplayMode.Materials
    End Select
  End Sub

#End Region

#Region " Properties "

  Public Overrides Property Name As String
    Get
      Return _Standard.Name
    End Get
    Set(ByVal value As String)
      SetProperty(_Standard.Name, value, "Name")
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
    ' The parent is checked first, so a standard under a hidden region is hidden whatever standard
    ' name is selected.
    If Me.Name = "All" OrElse
       Me.Parent.IsFilteredOut Then
      Return True
    ElseIf filterData.SelectedStandardName = "All" OrElse
           String.Compare(filterData.SelectedStandardName, Me.Name) = 0 Then
      Return False
    Else
      Return True
    End If
  End Function

  Private Sub CreateFrameSectionGroups()
    Dim groups = From frame In _FrameSections
                 Group By Type = frame.Type
                 Into Group

    For Each group In From grp In groups Select New FrameSectionGroupViewModel(EnumHelper.Description(grp.Type), grp.Group, Me)
      _Children.Add(group)
    Next
  End Sub

#End Region

End Class
