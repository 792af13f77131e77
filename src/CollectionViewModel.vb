' Builds the tree node for one collection of a standard, used when the library is shown in the All
' display mode. The constructor stores the model collection and calls Initialize, which wraps each
' item according to the collection type. Frame sections are then grouped by section type into
' FrameSectionGroupViewModel children. The node's filter result follows its parent.
Imports System.Collections.ObjectModel

Imports ZENLELIX.Core.UI

Friend Class CollectionViewModel : Inherits TreeItemViewModel

#Region " Fields "

  Private _Collection As Collection
  Private _FrameSections As ObservableCollection(Of FrameSectionViewModel)
  Private _Vehicles As ObservableCollection(Of VehicleViewModel)

#End Region

#Region " Constructors "

  Friend Sub New(ByVal collection As Collection, ByVal parent As ITreeItem)
    If collection Is Nothing Then Throw New ArgumentNullException("collection")
    _Collection = collection
    Me.Parent = parent
    Initialize()
  End Sub

#End Region

#Region " Methods "

  Friend Sub Initialize()
    ' Children are rebuilt from scratch, so calling Initialize again discards earlier groups.
    _Children = New ObservableCollection(Of ITreeItem)
    Select Case _Collection.Type
      Case CollectionType.FrameSections
        ' Sections get no parent here; the group view model that receives them sets itself as
        ' their parent.
        _FrameSections = New ObservableCollection(Of FrameSectionViewModel)(From x In _Collection.Items Select New FrameSectionViewModel(CType(x.Value, FrameSection), Nothing))
        CreateFrameSectionGroups()
      Case CollectionType.Vehicles
        _Vehicles = New ObservableCollection(Of VehicleViewModel)(From x In _Collection.Items Select New VehicleViewModel(CType(x.Value, Vehicle), Nothing))
    End Select
  End Sub

#End Region

#Region " Properties "

  Friend ReadOnly Property Type As CollectionType
    Get
      Return _Collection.Type
    End Get
  End Property

  Public Overrides Property Name As String
    Get
      Return _Collection.Name
    End Get
    Set(ByVal value As String)
      SetProperty(_Collection.Name, value, "Name")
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
    ' There is no name test here: the collection is excluded only when its parent is.
    If Parent.IsFilteredOut Then
      Return True
    Else
      Return False
    End If
  End Function

  Private Sub CreateFrameSectionGroups()
    Dim groups = From frame In _FrameSections
                 Group By Type = frame.Type
                 Into Group

    ' One group is made per distinct section type, in order of first appearance, and each is named
    ' by EnumHelper.Description of that type. For example, sections typed A, B, A give group A
    ' with two sections and group B with one.
    For Each group In From grp In groups Select New FrameSectionGroupViewModel(EnumHelper.Description(grp.Type), grp.Group, Me)
      _Children.Add(group)
    Next
  End Sub

#End Region

End Class
