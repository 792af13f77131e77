' A view model for a dialog that picks frame sections from a library tree and hands them back
' through a callback. The constructor wraps the library in a LibraryViewModel and stores the
' callback and materials, using "All" for any missing region or standard. It then calls
' Initialize, which preselects the region, standard and material. Setting the region or standard
' writes its name into the shared FilterData and re-runs the tree filter. SelectedItem drives a
' preview image that is redrawn on every read. The import command gathers every selected section
' in the tree, closes the window passed as its parameter and invokes the callback.
Imports System.Windows
Imports System.Windows.Media
Imports ZENLELIX.Core.UI

Public Class QuickAddFrameSectionsViewModel
    Inherits ViewModelBase

#Region " Fields "
    ''' <summary>
    ''' Holds the selected region and standard names that every node's FilterPredicate reads.
    ''' Initialize must create it before assigning SelectedRegion, because both selection setters
    ''' write to it.
    ''' </summary>
    Private _Filter As FilterData
    Private _Callback As CallbackDelegate
    ''' <summary>
    ''' The region name to preselect. It becomes "All" when the caller passes Nothing or an empty
    ''' string; _UserStandard follows the same rule.
    ''' </summary>
    Private _UserRegion As String
    Private _UserStandard As String
    Private _Data As LibraryViewModel
    Private _SelectedRegion As ITreeItem
    Private _SelectedStandard As ITreeItem
    Private _SelectedItem As ITreeItem
    Private _ShapeImage As DrawingImage
    Private _Materials As Dictionary(Of Integer, String)
    Private _SelectedMaterial As Integer
    Private _SaveSettings As Boolean

#End Region


#Region " Constructors "

    ''' <summary>
    ''' With no callback given, importing can close the window but delivers nothing.
    ''' </summary>
    Public Sub New(library As Library)
        MyClass.New(library, Nothing, New Dictionary(Of Integer, String), Nothing, Nothing)
    End Sub
    Public Sub New(library As Library, callback As CallbackDelegate, materials As Dictionary(Of Integer, String), region As String, standard As String)
        ' DisplayMode is set on the type rather than on an instance. ApplyFilter reads it there,
        ' and FrameSections selects the four-level region/standard/group/section walk.
        LibraryViewModel.DisplayMode = LibraryDisplayMode.FrameSections

        _Data = New LibraryViewModel(library)

        _Callback = callback
        _Materials = materials

        If String.IsNullOrEmpty(region) Then
            _UserRegion = "All"
        Else
            _UserRegion = region
        End If

        If String.IsNullOrEmpty(standard) Then
            _UserStandard = "All"
        Else
            _UserStandard = standard
        End If

        ' Called last, because it needs _Data, both user names and _Materials to be set.
        Initialize()
    End Sub

#End Region

#Region " Methods "

    Friend Sub Initialize()
        _ShapeImage = Nothing

        _Filter = New FilterData()
        ' Falls back to the first region, so the library must have at least one. The name is
        ' searched in Children but the matching index is read from UnfilteredItems, so both lists
        ' must keep the same order. Each assignment runs the setter, which filters the tree again.
        SelectedRegion = _Data.UnfilteredItems(0)
        For i As Integer = 0 To _Data.Children.Count - 1
            If _Data.Children(i).Name = _UserRegion Then
                SelectedRegion = _Data.UnfilteredItems(i)
                Exit For
            End If
        Next

        ' Uses whichever region the loop above settled on. The standard lookup has the same
        ' Children/UnfilteredItems ordering rule.
        SelectedStandard = _SelectedRegion.UnfilteredItems(0)
        For i As Integer = 0 To _SelectedRegion.Children.Count - 1
            If _SelectedRegion.Children(i).Name = _UserStandard Then
                SelectedStandard = _SelectedRegion.UnfilteredItems(i)
                Exit For
            End If
        Next

        ' The first key becomes the default material. An empty dictionary gives 0, since Keys(0)
        ' is ElementAtOrDefault(0) there.
        SelectedMaterial = _Materials.Keys(0)
    End Sub

#End Region

#Region " Properties "

    Public ReadOnly Property Data As LibraryViewModel
        Get
            Return _Data
        End Get
    End Property
    Public Property SelectedRegion As ITreeItem
        Get
            Return _SelectedRegion
        End Get
        Set(value As ITreeItem)
            ' Only on a real change, the standard field is reset to the new region's first
            ' standard. This bypasses the SelectedStandard setter, so no notification is raised
            ' and the filter's standard name is left as it was.
            If SetProperty(_SelectedRegion, value, "SelectedRegion") Then
                _SelectedStandard = _SelectedRegion.UnfilteredItems(0)
            End If

            ' Runs even when the value is unchanged, so reassigning the same region still filters
            ' again. The value must not be Nothing, since its Name is read.
            _Filter.SelectedRegionName = value.Name
            ApplyFilter()
        End Set
    End Property
    Public Property SelectedStandard As ITreeItem
        Get
            Return _SelectedStandard
        End Get
        Set(value As ITreeItem)
            ' A cleared standard falls back to the first standard of the current region instead of
            ' staying empty.
            If value Is Nothing Then
                value = _SelectedRegion.UnfilteredItems(0)
            End If

            SetProperty(_SelectedStandard, value, "SelectedStandard")

            _Filter.SelectedStandardName = value.Name
            ApplyFilter()
        End Set
    End Property
    Friend Property SelectedItem As ITreeItem
        Get
            Return _SelectedItem
        End Get
        Set(value As ITreeItem)
            ' Both dependent notifications are raised even when SetProperty reports no change, so
            ' the preview is rebuilt on every assignment.
            SetProperty(_SelectedItem, value, "SelectedItem")
            OnPropertyChanged("ShapeImage")
            OnPropertyChanged("SelectedItemName")
        End Set
    End Property
    Public ReadOnly Property SelectedItemName As String
        Get
            If _SelectedItem Is Nothing Then
                Return "Select an Item"
            End If
            Return _SelectedItem.Name
        End Get
    End Property
    ''' <summary>
    ''' No caching: each read runs DrawShape and rebuilds the image from the selected item's points.
    ''' </summary>
    Public ReadOnly Property ShapeImage As DrawingImage
        Get
            DrawShape()
            Return _ShapeImage
        End Get
    End Property
    Public ReadOnly Property Materials As Dictionary(Of Integer, String)
        Get
            Return _Materials
        End Get
    End Property
    Public Property SelectedMaterial As Integer
        Get
            Return _SelectedMaterial
        End Get
        Set(value As Integer)
            SetProperty(_SelectedMaterial, value, "SelectedMaterial")
        End Set
    End Property
    Public Property SaveSettings As Boolean
        Get
            Return _SaveSettings
        End Get
        Set(value As Boolean)
            SetProperty(_SaveSettings, value, "SaveSettings")
        End Set
    End Property

#End Region

#Region " ICommands "

    ''' <summary>
    ''' Passing True keeps the command always executable.
    ''' </summary>
    Private _ImportFrameSectionsCommand As New ActionCommand(AddressOf ImportFrameSectionsExecute, True)
    Public ReadOnly Property ImportFrameSectionsCommand As System.Windows.Input.ICommand
        Get
            Return _ImportFrameSectionsCommand
        End Get
    End Property

#End Region

#Region " ICommand Methods"
    ''' <summary>
    ''' Any display mode other than All or FrameSections leaves the filter flags untouched.
    ''' </summary>
    Friend Sub ApplyFilter()
        Select Case LibraryViewModel.DisplayMode
            Case LibraryDisplayMode.All
                ApplyFilterAll()
            Case LibraryDisplayMode.FrameSections
                ApplyFilterFrameSections()
        End Select
    End Sub

    ''' <summary>
    ''' Walks five levels. Each node first gets IsFilteredOut from its own predicate, then is forced
    ''' visible if any child stayed visible. For example, a group its predicate hides but with one
    ''' visible item ends up shown. A node its own predicate keeps stays visible even when all its
    ''' children are hidden.
    ''' </summary>
    Private Sub ApplyFilterAll()

        For Each region As ITreeItem In _Data.Children
            Dim regionKeep As Boolean = False
            region.IsFilteredOut = region.FilterPredicate.Invoke(_Filter)
            For Each standard As ITreeItem In region.Children
                Dim standardKeep As Boolean = False
                standard.IsFilteredOut = standard.FilterPredicate.Invoke(_Filter)
                For Each group As ITreeItem In standard.Children
                    Dim groupKeep As Boolean = False
                    group.IsFilteredOut = group.FilterPredicate.Invoke(_Filter)
                    For Each item As ITreeItem In group.Children
                        Dim itemKeep As Boolean = False
                        item.IsFilteredOut = item.FilterPredicate.Invoke(_Filter)
                        For Each component As ITreeItem In item.Children
                            component.IsFilteredOut = component.FilterPredicate.Invoke(_Filter)
                            If Not component.IsFilteredOut Then
                                itemKeep = True
                            End If
                        Next
                        If itemKeep Then item.IsFilteredOut = False
                        If Not item.IsFilteredOut Then groupKeep = True
                    Next
                    If groupKeep Then group.IsFilteredOut = False
                    If Not group.IsFilteredOut Then standardKeep = True
                Next
                If standardKeep Then standard.IsFilteredOut = False
                If Not standard.IsFilteredOut Then regionKeep = True
            Next
            If regionKeep Then region.IsFilteredOut = False
        Next

    End Sub

    ''' <summary>
    ''' Same bottom-up rule as ApplyFilterAll, one level shorter, with frame sections as the leaves.
    ''' </summary>
    Private Sub ApplyFilterFrameSections()

        For Each region As ITreeItem In _Data.Children
            Dim regionKeep As Boolean = False
            region.IsFilteredOut = region.FilterPredicate.Invoke(_Filter)
            For Each standard As ITreeItem In region.Children
                Dim standardKeep As Boolean = False
                standard.IsFilteredOut = standard.FilterPredicate.Invoke(_Filter)
                For Each group As ITreeItem In standard.Children
                    Dim groupKeep As Boolean = False
                    group.IsFilteredOut = group.FilterPredicate.Invoke(_Filter)
                    For Each section As ITreeItem In group.Children
                        section.IsFilteredOut = section.FilterPredicate.Invoke(_Filter)
                        If Not section.IsFilteredOut Then groupKeep = True
                    Next
                    If groupKeep Then group.IsFilteredOut = False
                    If Not group.IsFilteredOut Then standardKeep = True
                Next
                If standardKeep Then standard.IsFilteredOut = False
                If Not standard.IsFilteredOut Then regionKeep = True
            Next
            If regionKeep Then region.IsFilteredOut = False
        Next

    End Sub
    Private Sub DrawShape()
        ' With no section selected there is no shape, not the last one drawn.
        _ShapeImage = Nothing
        Dim shapeGeo As New StreamGeometry()
        Dim geoGroup As New GeometryGroup()
        Dim geoDraw As New GeometryDrawing()

        ' The selected item must be a FrameSectionViewModel with at least one point. TryCast gives
        ' Nothing for any other type, and Points(0) is read directly.
        If _SelectedItem IsNot Nothing Then
            Dim width As Double
            Dim height As Double
            Dim scalingFactor As Double
            Dim section As FrameSectionViewModel = TryCast(_SelectedItem, FrameSectionViewModel)

            ' Width and height start at 0 and become the largest X and Y, so negative coordinates
            ' never enlarge them.
            For i As Integer = 0 To section.Points.Count - 1
                If section.Points(i).X > width Then
                    width = section.Points(i).X
                End If
                If section.Points(i).Y > height Then
                    height = section.Points(i).Y
                End If
            Next

            ' Scales the larger extent to 300 units. For example, a largest X of 150 and a largest
            ' Y of 100 give a factor of 2 and a 300 by 200 drawing.
            If width > height Then
                scalingFactor = 300 / width
            Else
                scalingFactor = 300 / height
            End If

            Using ctx As StreamGeometryContext = shapeGeo.Open()
                ' The figure is filled and closed, so the last point joins back to the first
                ' without an explicit LineTo.
                ctx.BeginFigure(New Point(section.Points(0).X * scalingFactor, section.Points(0).Y * scalingFactor), True, True)

                For i As Integer = 1 To section.Points.Count - 1
                    ctx.LineTo(New Point(section.Points(i).X * scalingFactor, section.Points(i).Y * scalingFactor), True, True)
                Next
            End Using
            geoGroup.Children.Add(shapeGeo)

            geoDraw.Geometry = geoGroup
            geoDraw.Brush = New LinearGradientBrush(Colors.LightBlue, Colors.LightSteelBlue, 45)
            geoDraw.Pen = New Pen(Brushes.Black, 0.5)

            _ShapeImage = New DrawingImage(geoDraw)
            ' Freezing makes the image immutable, so WPF can share it across threads and skip
            ' change tracking.
            _ShapeImage.Freeze()
        End If
    End Sub
    ''' <summary>
    ''' Scans the whole tree whether or not nodes are filtered out, collecting every section whose
    ''' IsSelected is True. Each CType requires the exact view model type at that level, or it
    ''' throws InvalidCastException.
    ''' </summary>
    Private Sub ImportFrameSectionsExecute(parameter As Object)
        Dim sections As New List(Of FrameSection)

        For Each region In _Data.Children
            Dim rvm As RegionViewModel = CType(region, RegionViewModel)
            For Each standard In rvm.Children
                Dim svm As StandardViewModel = CType(standard, StandardViewModel)
                For Each group In svm.Children
                    Dim gvm As FrameSectionGroupViewModel = CType(group, FrameSectionGroupViewModel)
                    For Each sect In gvm.Children
                        Dim fsvm As FrameSectionViewModel = CType(sect, FrameSectionViewModel)
                        If (fsvm.IsSelected = True) Then
                            sections.Add(fsvm.Section)
                        End If
                    Next
                Next
            Next
        Next

        ' With no sections selected and SaveSettings off, nothing happens and the window stays
        ' open.
        If sections.Count > 0 OrElse _SaveSettings Then
            ' The command parameter is expected to be the dialog window; any other value just
            ' skips closing. The window closes before the callback runs.
            Dim win As Window = TryCast(parameter, Window)
            If win IsNot Nothing Then
                win.Close()
            End If
            ' Region and standard names are passed only when the user asked to save settings;
            ' otherwise the callback receives Nothing for both.
            If _SaveSettings Then
                _Callback?.Invoke(sections, _SelectedMaterial, _SelectedRegion.Name, _SelectedStandard.Name)
            Else
                _Callback?.Invoke(sections, _SelectedMaterial, Nothing, Nothing)
            End If
        End If
    End Sub
    Private Function ImportFrameSectionsCanExecute() As Boolean
        Return True
    End Function
#End Region

#Region " Delegate: CallBack "
    ''' <summary>
    ''' materialIndex receives the selected key from the materials dictionary, not a position in it.
    ''' </summary>
    Public Delegate Sub CallbackDelegate(sections As List(Of FrameSection), materialIndex As Integer, region As String, standard As String)

#End Region

End Class
