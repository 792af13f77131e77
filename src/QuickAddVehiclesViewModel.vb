' Backs a dialog that lets the user pick vehicles from a library tree filtered by region and
' standard, preview the chosen vehicle as plan and elevation drawings, and hand the picks back
' through a callback. The constructor wraps the library in a LibraryViewModel, then Initialize
' preselects a region and standard by name. Each selection setter writes its name into the shared
' FilterData and reruns ApplyFilter, which marks tree nodes IsFilteredOut. Setting SelectedItem
' raises change notices for the image and caption properties, and the image getters redraw from
' the item's loads on every read. The import command gathers the ticked vehicles, closes the
' window passed as its parameter, then invokes the callback.
Imports ZENLELIX.Core.UI
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows

Public Class QuickAddVehiclesViewModel
	Inherits ViewModelBase


	''' <summary>
	''' Holds the region and standard names that the filter walk tests each node against; both
	''' selection setters write into it before calling ApplyFilter.
	''' </summary>
	Private _Filter As FilterData
	''' <summary>
	''' May be Nothing when the single-argument constructor is used, in which case importing invokes
	''' no callback.
	''' </summary>
	Private _Callback As CallbackDelegate
	''' <summary>
	''' Names to preselect in Initialize; the constructor stores "All" when the caller passes
	''' Nothing or an empty string.
	''' </summary>
	Private _UserRegion As String
	Private _UserStandard As String

	Private _Data As LibraryViewModel

	Private _SelectedRegion As ITreeItem
	Private _SelectedStandard As ITreeItem
	''' <summary>
	''' Assigned from outside this class through the Friend property; the previews and captions read
	''' it.
	''' </summary>
	Private _SelectedItem As ITreeItem

	''' <summary>
	''' Hold only the most recent drawing; each read of PlanImage or ElevationImage replaces it.
	''' </summary>
	Private _PlanImage As DrawingImage
	Private _ElevationImage As DrawingImage

	Private _SaveSettings As Boolean


	'Commands
	Private _ImportVehiclesCommand As New ActionCommand(AddressOf ImportVehiclesExecute, True)

#Region " Constructors "

	''' <summary>
	''' Passes Nothing for callback, region and standard, so both names default to "All" and
	''' importing calls nothing back.
	''' </summary>
	Public Sub New(ByVal library As Library)
		Me.New(library, Nothing, Nothing, Nothing)
	End Sub

	Public Sub New(ByVal library As Library, ByVal callback As CallbackDelegate, ByVal region As String, ByVal standard As String)
		MyBase.New()
		'This sets the Treeview
		LibraryViewModel.DisplayMode = LibraryDisplayMode.Vehicles
		' The display mode set just above is shared across all instances and is assigned before
		' this LibraryViewModel is built; ApplyFilter later reads the same shared value to choose
		' its tree walk.
		_Data = New LibraryViewModel(library)
		_Callback = callback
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
		' Must run last, because it reads _Data and the two preferred names set above.
		Initialize()
	End Sub

	Friend Sub Initialize()

		_PlanImage = Nothing
		_ElevationImage = Nothing

		' Created before any selection is made, because the SelectedRegion and SelectedStandard
		' setters both write into it.
		_Filter = New FilterData
		' Falls back to the first region, so the library must contain at least one or this index
		' throws. The loop finds the matching name among Children and then takes the same index
		' from UnfilteredItems.
		SelectedRegion = _Data.UnfilteredItems(0)
		For i As Integer = 0 To _Data.Children.Count - 1
			If _Data.Children.Item(i).Name = _UserRegion Then
				SelectedRegion = _Data.UnfilteredItems(i)
				Exit For
			End If
		Next
		' Setting the standard after the region also puts the standard name into the filter, which
		' the region setter leaves unchanged.
		SelectedStandard = _SelectedRegion.UnfilteredItems(0)
		For i As Integer = 0 To _SelectedRegion.Children.Count - 1
			If _SelectedRegion.Children.Item(i).Name = _UserStandard Then
				SelectedStandard = _SelectedRegion.UnfilteredItems(i)
				Exit For
			End If
		Next
	End Sub

#End Region

#Region " Events "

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
			' When the region changes, the standard field is reset directly to the new region's
			' first standard, without a change notice for SelectedStandard.
			If SetProperty(_SelectedRegion, value, "SelectedRegion") Then 'Region selected
				_SelectedStandard = _SelectedRegion.UnfilteredItems(0)
			End If
			' This runs even when the value is unchanged, so re-selecting the same region still
			' re-filters. A Nothing value throws here.
			_Filter.SelectedRegionName = value.Name
			ApplyFilter()
		End Set
	End Property

	Public Property SelectedStandard As ITreeItem
		Get
			Return _SelectedStandard
		End Get
		Set(value As ITreeItem)
			If value Is Nothing Then
				' A cleared standard falls back to the current region's first one, so a region
				' must already be selected.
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
			' Since the image getters redraw on read, these notices make bound views fetch freshly
			' drawn previews and captions for the new item.
			SetProperty(_SelectedItem, value, "SelectedItem")
			OnPropertyChanged("PlanImage")
			OnPropertyChanged("ElevationImage")
			OnPropertyChanged("SelectedItemName")
			OnPropertyChanged("txtLoadPlan")
			OnPropertyChanged("txtLoadElevation")
		End Set
	End Property

	Public ReadOnly Property SelectedItemName As String
		Get
			If _SelectedItem Is Nothing Then
				' With no selection, a translated prompt is shown in place of a name; the two load
				' captions below reuse it unchanged.
				Return CallBackDefinitions.GetTranslation("Select an Item", "QuickAddVehicles")
			Else
				Return _SelectedItem.Name
			End If
		End Get
	End Property

	''' <summary>
	''' Redraws on every read. With no selection, or with loads of zero total length, there is
	''' no image.
	''' </summary>
	Public ReadOnly Property PlanImage As DrawingImage
		Get
			DrawPlan()
			Return _PlanImage
		End Get
	End Property

	''' <summary>
	''' Like PlanImage, this rebuilds through DrawElevation on every read, so there is no image when
	''' nothing is selected or the loads have zero total length.
	''' </summary>
	Public ReadOnly Property ElevationImage As DrawingImage
		Get
			DrawElevation()
			Return _ElevationImage
		End Get
	End Property

	Public Property SaveSettings As Boolean
		Get
			Return _SaveSettings
		End Get
		Set(value As Boolean)
			SetProperty(_SaveSettings, value, "SaveSettings")
		End Set
	End Property

	'Commands
	Public ReadOnly Property ImportVehiclesCommand As ICommand
		Get
			Return _ImportVehiclesCommand
		End Get
	End Property

	Public ReadOnly Property txtQuickAddVehicles As String
		Get
			Return CallBackDefinitions.GetTranslation("Quick Add Vehicles", "QuickAddVehicles")
		End Get
	End Property

	Public ReadOnly Property txtLibrary As String
		Get
			Return CallBackDefinitions.GetTranslation("Library", "QuickAddVehicles")
		End Get
	End Property
	Public ReadOnly Property txtLoadPlan As String
		Get
			If _SelectedItem Is Nothing Then
				Return SelectedItemName
			Else
				' The translated template has one {0} slot, which receives the item name.
				Return String.Format(CallBackDefinitions.GetTranslation("Load Plan - {0}", "QuickAddVehicles"), SelectedItemName)
			End If
		End Get
	End Property
	Public ReadOnly Property txtLoadElevation As String
		Get
			If _SelectedItem Is Nothing Then
				Return SelectedItemName
			Else
				Return String.Format(CallBackDefinitions.GetTranslation("Load Elevation - {0}", "QuickAddVehicles"), SelectedItemName)
			End If
		End Get
	End Property

	Public ReadOnly Property txtFilters As String
		Get
			Return CallBackDefinitions.GetTranslation("Filters", "QuickAddVehicles")
		End Get
	End Property

	Public ReadOnly Property txtRegion As String
		Get
			Return CallBackDefinitions.GetTranslation("Region", "QuickAddVehicles")
		End Get
	End Property

	Public ReadOnly Property txtStandard As String
		Get
			Return CallBackDefinitions.GetTranslation("Standard", "QuickAddVehicles")
		End Get
	End Property

	Public ReadOnly Property txtSaveFiltersAsDefault As String
		Get
			Return CallBackDefinitions.GetTranslation("Save Filters as Default", "QuickAddVehicles")
		End Get
	End Property

	Public ReadOnly Property txtOK As String
		Get
			Return CallBackDefinitions.GetTranslation("OK", "QuickAddVehicles")
		End Get
	End Property

	Public ReadOnly Property txtCancel As String
		Get
			Return CallBackDefinitions.GetTranslation("Cancel", "QuickAddVehicles")
		End Get
	End Property

#End Region

#Region " Methods "

	Friend Sub ApplyFilter()
		' The constructor sets Vehicles, so in normal use this runs ApplyFilterAll.
		Select Case LibraryViewModel.DisplayMode
			Case LibraryDisplayMode.All, LibraryDisplayMode.Vehicles 'All is not supposed to occur, but if it does we will just force vehicles
				ApplyFilterAll()
			Case LibraryDisplayMode.FrameSections 'Not to be called
				ApplyFilterFrameSections()
		End Select
	End Sub

	''' <summary>
	''' Walks five levels below the root. Each node first takes its own predicate result, and then
	''' any node with a visible child is forced visible, bottom-up. For example, a visible item
	''' makes its part4 visible even if part4's own predicate rejects it, and that carries up to
	''' part1. A node that passes its own predicate stays visible even when all its children are
	''' filtered out. A level with no children keeps its own result and sets no flag for its parent.
	''' </summary>
	Private Sub ApplyFilterAll()
		Dim hasSub1, hasSub2, hasSub3, hasBottom As Boolean
		For Each part1 In _Data.Children
			' Each flag is reset per parent, so it only records visible children of the current
			' node.
			hasSub1 = False
			part1.IsFilteredOut = part1.FilterPredicate(_Filter)
			For Each part2 In part1.Children
				hasSub2 = False
				part2.IsFilteredOut = part2.FilterPredicate(_Filter)
				For Each part3 In part2.Children
					hasSub3 = False
					part3.IsFilteredOut = part3.FilterPredicate(_Filter)
					For Each part4 In part3.Children
						hasBottom = False
						part4.IsFilteredOut = part4.FilterPredicate(_Filter)
						For Each item In part4.Children
							item.IsFilteredOut = item.FilterPredicate(_Filter)
							If item.IsFilteredOut = False Then hasBottom = True
						Next
						If hasBottom Then part4.IsFilteredOut = False
						If part4.IsFilteredOut = False Then hasSub3 = True
					Next
					If hasSub3 Then part3.IsFilteredOut = False
					If part3.IsFilteredOut = False Then hasSub2 = True
				Next
				If hasSub2 Then part2.IsFilteredOut = False
				If part2.IsFilteredOut = False Then hasSub1 = True
			Next
			If hasSub1 Then part1.IsFilteredOut = False
		Next
	End Sub

	''' <summary>
	''' Same bottom-up rule as ApplyFilterAll, but only four levels deep.
	''' </summary>
	Private Sub ApplyFilterFrameSections()
		Dim hasSub1, hasSub2, hasBottom As Boolean
		For Each part1 In _Data.Children
			hasSub1 = False
			part1.IsFilteredOut = part1.FilterPredicate(_Filter)
			For Each part2 In part1.Children
				hasSub2 = False
				part2.IsFilteredOut = part2.FilterPredicate(_Filter)
				For Each part3 In part2.Children
					hasBottom = False
					part3.IsFilteredOut = part3.FilterPredicate(_Filter)
					For Each item In part3.Children
						item.IsFilteredOut = item.FilterPredicate(_Filter)
						If item.IsFilteredOut = False Then hasBottom = True
					Next
					If hasBottom Then part3.IsFilteredOut = False
					If part3.IsFilteredOut = False Then hasSub2 = True
				Next
				If hasSub2 Then part2.IsFilteredOut = False
				If part2.IsFilteredOut = False Then hasSub1 = True
			Next
			If hasSub1 Then part1.IsFilteredOut = False
		Next
	End Sub

	''' <summary>
	''' Walks regions, then standards, then vehicles, and collects every vehicle whose IsSelected is
	''' set. The typed loop variables cast each child, so a child of another type throws.
	''' </summary>
	Private Sub ImportVehiclesExecute(ByVal parameter As Object)
		Dim vehiclesToImport As New List(Of Vehicle)
		For Each region As RegionViewModel In _Data.Children
			For Each standard As StandardViewModel In region.Children
				For Each vehicle As VehicleViewModel In standard.Children
					If vehicle.IsSelected Then
						vehiclesToImport.Add(vehicle.Vehicle)
					End If
				Next
			Next
		Next
		' With nothing picked and SaveSettings off, nothing happens and the window stays open.
		If vehiclesToImport.Count > 0 OrElse _SaveSettings Then
			' The command parameter is expected to be the dialog window; any other value skips the
			' close but still runs the callback.
			Dim window As Window = TryCast(parameter, Window)
			If window IsNot Nothing Then
				window.Close()
			End If
			If _SaveSettings Then
				' The region and standard names are sent only when SaveSettings is on, so the
				' receiver can keep them as defaults. Otherwise both are Nothing.
				_Callback?.Invoke(vehiclesToImport, _SelectedRegion.Name, _SelectedStandard.Name)
			Else
				_Callback?.Invoke(vehiclesToImport, Nothing, Nothing)
			End If
		End If
	End Sub

	''' <summary>
	''' Reports that the command can always run.
	''' </summary>
	Private Function ImportVehiclesCanExecute() As Boolean

		Return True
	End Function


	Private Sub DrawPlan()
		_PlanImage = Nothing

		'only draw plan image when _SelectedItem is a vehicle
		If _SelectedItem IsNot Nothing Then

			' vehicle is used later without a check, so any selected item must be a
			' VehicleViewModel.
			Dim vehicle As VehicleViewModel = TryCast(_SelectedItem, VehicleViewModel)

			' Plan layout: x runs from 5 to 495 (490 units across the vehicle length) and y from 7
			' to 193 (186 units across frameWidth). Loads are laid end to end in list order.
			Dim drawing As New DrawingGroup
			Dim pen As New Pen(Brushes.Blue, 1)
			Dim maxUniformWidth, minWidth As Double
			Dim hasLeadingLoad, hasTrailingLoad As Boolean

			'Get initial layout values
			For Each vehicleLoad As VehicleLoad In vehicle.Vehicle.Loads
				' set minimum uniformWidth
				If vehicleLoad.UniformWidthType = VehicleUniformLoadWidthType.Fixed Then
					' This keeps the widest fixed uniform width, and the axle widths below as
					' well.
					If maxUniformWidth < vehicleLoad.UniformWidth Then maxUniformWidth = vehicleLoad.UniformWidth
				End If
				'Set load width from vehicle load
				If vehicleLoad.LengthType <> VehicleLoadType.TrailingLoad AndAlso
							vehicleLoad.LengthType <> VehicleLoadType.FloatingAxleMoments AndAlso
							vehicleLoad.LengthType <> VehicleLoadType.FloatingAxleOther AndAlso
							vehicleLoad.AxleWidthType <> VehicleAxleLoadWidthType.OnePoint AndAlso
							vehicleLoad.AxleWidthType <> VehicleAxleLoadWidthType.LaneWidthLine Then
					' Also counts axle widths, except for loads with no axle width (one point,
					' lane-width line) and for trailing or floating loads. The widest of these and
					' the fixed uniform widths sets the frame.
					If maxUniformWidth < vehicleLoad.AxleWidth Then maxUniformWidth = vehicleLoad.AxleWidth
				End If
				'Set minimum length
				If vehicleLoad.LengthType = VehicleLoadType.FixedLength OrElse vehicleLoad.LengthType = VehicleLoadType.VariableLength Then
					' Despite the name, this keeps the largest MinDistance among fixed and
					' variable loads; leading and trailing loads use it as their drawn length.
					If minWidth < vehicleLoad.MinDistance Then minWidth = vehicleLoad.MinDistance
				End If
				'Set has leading or trailing load values
				If vehicleLoad.LengthType = VehicleLoadType.LeadingLoad Then hasLeadingLoad = True
				If vehicleLoad.LengthType = VehicleLoadType.TrailingLoad Then hasTrailingLoad = True
			Next

			' A width or length of zero falls back to 1, so frameWidth is never just the two lane
			' edges and leading or trailing loads always get length.
			If maxUniformWidth = 0 Then maxUniformWidth = 1
			If minWidth = 0 Then minWidth = 1

			' Example: LaneExteriorEdge 0.5 and widest width 2 give frameWidth 3, so ratioHeight
			' is 186/3 = 62.
			Dim frameWidth As Double = 2 * vehicle.Vehicle.Settings.LaneExteriorEdge + maxUniformWidth
			Dim leadingLength As Double = 0
			Dim trailingLength As Double = 0
			Dim length As Double = 0
			If hasLeadingLoad Then leadingLength = minWidth
			If hasTrailingLoad Then trailingLength = minWidth

			For Each vehicleLoad As VehicleLoad In vehicle.Vehicle.Loads
				If vehicleLoad.LengthType = VehicleLoadType.FixedLength OrElse vehicleLoad.LengthType = VehicleLoadType.VariableLength Then length += vehicleLoad.MinDistance
			Next
			' Example: fixed MinDistance 4, variable 6, plus a leading load gives minWidth 6 and
			' length 4+6+6 = 16, so ratioWidth is 490/16 = 30.625.
			length += leadingLength + trailingLength

			'Draw image
			If length <> 0 Then

				Dim ratioWidth As Double = 490.0 / length
				Dim ratioHeight As Double = 186 / frameWidth

				Using context As DrawingContext = drawing.Open
					Dim startw As Double = 5
					Dim starth, width, line, uload As Double

					For Each vehicleLoad As VehicleLoad In vehicle.Vehicle.Loads
						Select Case vehicleLoad.LengthType
							Case VehicleLoadType.FixedLength, VehicleLoadType.VariableLength
								width = vehicleLoad.MinDistance * ratioWidth
							Case VehicleLoadType.LeadingLoad
								width = leadingLength * ratioWidth
							Case VehicleLoadType.TrailingLoad
								width = trailingLength * ratioWidth
							Case Else
								' Floating axle loads take no segment and draw nothing.
								Continue For
						End Select

						If vehicleLoad.UniformLoad <> 0 Then
							If vehicleLoad.UniformWidthType <> VehicleUniformLoadWidthType.Zero Then
								If vehicleLoad.UniformWidthType = VehicleUniformLoadWidthType.Fixed Then
									' This centres the band on the lane. With frameWidth 3,
									' ratioHeight 62 and UniformWidth 2, the band starts at 7 +
									' 62*0.5 = 38 and is 124 tall, ending at 162.
									starth = 7 + ratioHeight * (frameWidth - vehicleLoad.UniformWidth) / 2
									uload = vehicleLoad.UniformWidth * ratioHeight
								ElseIf vehicleLoad.UniformWidthType = VehicleUniformLoadWidthType.Lane Then
									starth = 7
									uload = 186
								End If
								context.DrawRectangle(Brushes.Red, Nothing, New Rect(startw, starth, width, uload))
							End If
						End If
						' Advances even when no rectangle is drawn, so later segments keep their
						' positions.
						startw += width
					Next

					startw = 5
					' This second pass moves x before drawing, so each axle sits at the right end
					' of its segment. Trailing loads fall to Case Else and get no axle.
					For Each vehicleLoad As VehicleLoad In vehicle.Vehicle.Loads
						Select Case vehicleLoad.LengthType
							Case VehicleLoadType.FixedLength, VehicleLoadType.VariableLength
								startw += vehicleLoad.MinDistance * ratioWidth
							Case VehicleLoadType.LeadingLoad
								startw += leadingLength * ratioWidth
							Case Else
								Continue For
						End Select

						If vehicleLoad.AxleLoad <> 0 Then
							Select Case vehicleLoad.AxleWidthType
								Case VehicleAxleLoadWidthType.OnePoint
									starth = 7 + ratioHeight * frameWidth / 2
									context.DrawEllipse(Brushes.Black, Nothing, New Point(startw, starth), 5, 5)
								Case VehicleAxleLoadWidthType.TwoPoints
									' Places the two points at either edge of the axle width,
									' centred. With frameWidth 3, AxleWidth 2 and ratioHeight 62,
									' they land at y 38 and 162.
									starth = 7 + ratioHeight * (frameWidth - vehicleLoad.AxleWidth) / 2
									context.DrawEllipse(Brushes.Black, Nothing, New Point(startw, starth), 5, 5)
									starth = 7 + ratioHeight * (((frameWidth - vehicleLoad.AxleWidth) / 2) + vehicleLoad.AxleWidth)
									context.DrawEllipse(Brushes.Black, Nothing, New Point(startw, starth), 5, 5)
								Case VehicleAxleLoadWidthType.FourPoints
									starth = 7 + ratioHeight * (frameWidth - vehicleLoad.AxleWidth) / 2
									context.DrawEllipse(Brushes.Black, Nothing, New Point(startw, starth), 5, 5)
									' The four points sit at 0, 1/3, 2/3 and the full axle width.
									starth = 7 + ratioHeight * (((frameWidth - vehicleLoad.AxleWidth) / 2) + vehicleLoad.AxleWidth * 1 / 3)
									context.DrawEllipse(Brushes.Black, Nothing, New Point(startw, starth), 5, 5)
									starth = 7 + ratioHeight * (((frameWidth - vehicleLoad.AxleWidth) / 2) + vehicleLoad.AxleWidth * 2 / 3)
									context.DrawEllipse(Brushes.Black, Nothing, New Point(startw, starth), 5, 5)
									starth = 7 + ratioHeight * (((frameWidth - vehicleLoad.AxleWidth) / 2) + vehicleLoad.AxleWidth)
									context.DrawEllipse(Brushes.Black, Nothing, New Point(startw, starth), 5, 5)
								Case VehicleAxleLoadWidthType.LaneWidthLine
									starth = 7
									line = 193
									context.DrawLine(pen, New Point(startw, starth), New Point(startw, line))
								Case VehicleAxleLoadWidthType.FixedWidthLine
									starth = 7 + ratioHeight * (frameWidth - vehicleLoad.AxleWidth) / 2
									line = 7 + ratioHeight * (((frameWidth - vehicleLoad.AxleWidth) / 2) + vehicleLoad.AxleWidth)
									context.DrawLine(pen, New Point(startw, starth), New Point(startw, line))
							End Select
						End If
					Next

					' Draws the two lane edges along the top and bottom of the frame.
					context.DrawLine(pen, New Point(5, 7), New Point(495, 7))
					context.DrawLine(pen, New Point(5, 193), New Point(495, 193))

				End Using
				_PlanImage = New DrawingImage(drawing)
				' Freezing makes the image read-only and usable from other threads.
				_PlanImage.Freeze()
			End If
		End If
	End Sub

	Private Sub DrawElevation()
		_ElevationImage = Nothing
		'only draw elevation image when _SelectedItem is a vehicle
		If _SelectedItem IsNot Nothing Then

			Dim vehicle As VehicleViewModel = TryCast(_SelectedItem, VehicleViewModel)

			Dim drawing As New DrawingGroup
			Dim penBlue As New Pen(Brushes.Blue, 1)
			Dim penBlack As New Pen(Brushes.Black, 1)
			' Here minLength and maxLength hold the smallest and largest load values, uniform or
			' axle, not lengths. They start at zero, so the range always includes zero.
			Dim minWidth, minLength, maxLength As Double

			Dim hasLeadingLoad, hasTrailingLoad As Boolean

			'Get load values
			For Each vehicleLoad As VehicleLoad In vehicle.Vehicle.Loads
				If vehicleLoad.LengthType <> VehicleLoadType.FloatingAxleMoments AndAlso
							vehicleLoad.LengthType <> VehicleLoadType.FloatingAxleOther Then
					If vehicleLoad.UniformLoad < minLength Then minLength = vehicleLoad.UniformLoad
					If vehicleLoad.UniformLoad > maxLength Then maxLength = vehicleLoad.UniformLoad
					If minLength > vehicleLoad.AxleLoad Then minLength = vehicleLoad.AxleLoad
					If maxLength < vehicleLoad.AxleLoad Then maxLength = vehicleLoad.AxleLoad
				End If
				If vehicleLoad.LengthType = VehicleLoadType.FixedLength OrElse vehicleLoad.LengthType = VehicleLoadType.VariableLength Then
					If vehicleLoad.MinDistance > minWidth Then minWidth = vehicleLoad.MinDistance
				End If
				If vehicleLoad.LengthType = VehicleLoadType.LeadingLoad Then hasLeadingLoad = True
				If vehicleLoad.LengthType = VehicleLoadType.TrailingLoad Then hasTrailingLoad = True
			Next

			If minWidth = 0 Then minWidth = 1

			' Example: loads from -5 to 10 give heightLines 15 and ratioHeight 180/15 = 12, with
			' the zero baseline at y = 5 + 12*10 = 125.
			Dim heightLines As Double = maxLength - minLength
			Dim leadingLength As Double = 0
			Dim trailingLength As Double = 0
			If hasLeadingLoad Then leadingLength = minWidth
			If hasTrailingLoad Then trailingLength = minWidth

			Dim length As Double = 0
			For Each vehicleLoad As VehicleLoad In vehicle.Vehicle.Loads
				If vehicleLoad.LengthType = VehicleLoadType.FixedLength OrElse vehicleLoad.LengthType = VehicleLoadType.VariableLength Then length += vehicleLoad.MinDistance
			Next
			length += leadingLength + trailingLength


			'Draw image
			If length <> 0 Then

				Dim ratioWidth As Double = 490.0 / length
				Dim ratioHeight As Double = 180 / heightLines

				Using context As DrawingContext = drawing.Open
					Dim startw As Double = 5
					Dim starth, width, uload As Double
					Dim line1, line2 As Double


					For Each vehicleLoad As VehicleLoad In vehicle.Vehicle.Loads
						Select Case vehicleLoad.LengthType
							Case VehicleLoadType.FixedLength, VehicleLoadType.VariableLength
								width = vehicleLoad.MinDistance * ratioWidth
							Case VehicleLoadType.LeadingLoad
								width = leadingLength * ratioWidth
							Case VehicleLoadType.TrailingLoad
								width = trailingLength * ratioWidth
							Case Else
								Continue For
						End Select

						If vehicleLoad.UniformLoad <> 0 Then
							' With the numbers above, a uniform load of 5 gives a rectangle from
							' 65 to 125. A load of -5 starts at 185, and subtracting its height of
							' 60 moves it to 125, so it hangs from 125 down to 185.
							starth = 5 + ratioHeight * (maxLength - vehicleLoad.UniformLoad)
							uload = Math.Abs(vehicleLoad.UniformLoad * ratioHeight)
							If vehicleLoad.UniformLoad < 0 Then starth -= uload ' if negative increase starth so rectangle doesn't go through bottom of graph
							context.DrawRectangle(Brushes.Red, Nothing, New Rect(startw, starth, width, uload))
						End If

						startw += width
					Next

					startw = 5
					For Each vehicleLoad As VehicleLoad In vehicle.Vehicle.Loads
						Select Case vehicleLoad.LengthType
							Case VehicleLoadType.FixedLength, VehicleLoadType.VariableLength
								startw += vehicleLoad.MinDistance * ratioWidth
							Case VehicleLoadType.LeadingLoad
								startw += leadingLength * ratioWidth
							Case Else
								Continue For
						End Select

						If vehicleLoad.AxleLoad <> 0 Then
							' Each axle is a vertical line from its value's height to the zero
							' baseline. For 10 that is from 5 to 125.
							line1 = 5 + ratioHeight * (maxLength - vehicleLoad.AxleLoad)
							line2 = 5 + ratioHeight * maxLength
							context.DrawLine(penBlack, New Point(startw, line1), New Point(startw, line2))
							If vehicleLoad.AxleLoad < 0 Then
								' Both arrow strokes start on the baseline. For a negative load
								' they run 10 below it (tip pointing up), and for a positive load
								' 10 above it (tip pointing down).
								context.DrawLine(penBlack, New Point(startw, line2), New Point(startw - 4, line2 + 10))
								context.DrawLine(penBlack, New Point(startw, line2), New Point(startw + 4, line2 + 10))
							Else
								context.DrawLine(penBlack, New Point(startw, line2), New Point(startw - 4, line2 - 10))
								context.DrawLine(penBlack, New Point(startw, line2), New Point(startw + 4, line2 - 10))
							End If
						End If

					Next

					' Draws the zero baseline across the full width.
					context.DrawLine(penBlue, New Point(5, 5 + ratioHeight * maxLength), New Point(495, 5 + ratioHeight * maxLength))

				End Using
				_ElevationImage = New DrawingImage(drawing)
				_ElevationImage.Freeze()
			End If
		End If
	End Sub

#End Region

	''' <summary>
	''' Receives the picked vehicles, plus the region and standard names when SaveSettings is on;
	''' otherwise both names are Nothing.
	''' </summary>
	Public Delegate Sub CallbackDelegate(ByVal vehicles As List(Of Vehicle), ByVal region As String, ByVal standard As String)

End Class
