' Wraps one FrameSection model as a tree leaf. It exposes the section, its type for grouping, its
' name and polygon points for drawing. It is excluded whenever its parent group is excluded.
Imports System.Windows.Media

Imports ZENLELIX.Core.UI

Friend Class FrameSectionViewModel : Inherits TreeItemViewModel

#Region " Fields "

  Private _FrameSection As FrameSection

#End Region

#Region " Constructors "

  Friend Sub New(ByVal frameSection As FrameSection, ByVal parent As ITreeItem)
    If frameSection Is Nothing Then Throw New ArgumentNullException("frameSection")
    _FrameSection = frameSection
    Me.Parent = parent
  End Sub

#End Region

#Region " Properties "

  Friend ReadOnly Property Section As FrameSection
    Get
      Return _FrameSection
    End Get
  End Property

  Friend ReadOnly Property Type As FrameSectionType
    Get
      Return _FrameSection.Type
    End Get
  End Property

  Public Overrides Property Name As String
    Get
      Return _FrameSection.Name
    End Get
    Set(ByVal value As String)
      SetProperty(_FrameSection.Name, value, "Name")
    End Set
  End Property

  Friend ReadOnly Property Points As PointCollection
    Get
      ' Nothing is cached here; GetPolygonPoints runs on every read.
      Return _FrameSection.GetPolygonPoints()
    End Get
  End Property

  Friend Overrides ReadOnly Property FilterPredicate As Predicate(Of FilterData)
    Get
      Return AddressOf Filter
    End Get
  End Property

#End Region

#Region " Private Methods "

  Private Function Filter(ByVal filterData As FilterData) As Boolean
    ' The result mirrors the parent's IsFilteredOut flag. Parent must be set before this runs, or
    ' reading it fails.
    If Parent.IsFilteredOut Then
      Return True
    Else
      Return False
    End If
  End Function

#End Region

End Class
