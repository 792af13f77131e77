Imports System.Windows

''' <summary>
''' Plays the host: reads the library folders named on the command line and opens both Quick Add
''' dialogs on them, printing what the user imports.
''' </summary>
Module Program

    ''' <summary>
    ''' Keys are the material indexes handed back to SectionsImported, which looks the name up here,
    ''' so an index other than 0 or 1 would throw KeyNotFoundException.
    ''' </summary>
    Private ReadOnly Materials As New Dictionary(Of Integer, String) From {{0, "Concrete 5000 psi"}, {1, "Concrete 8000 psi"}}

    ''' <summary>
    ''' WPF windows have to be created on a single-threaded apartment thread, so Main needs this
    ''' attribute before it builds either dialog.
    ''' </summary>
    <STAThread>
    Sub Main(args As String())
        CallBackDefinitions.GetTranslation = Function(text, node) text

        ' ReadFilesInFolders gives Nothing when it is handed only a folder that does not exist, so
        ' the check below stops before any view model is built.
        Dim library = New XMLHelper().ReadFilesInFolders(args)
        If library Is Nothing Then
            Console.WriteLine("Name one or more library folders that exist.")
            Return
        End If

        Dim sections = New QuickAddFrameSections With {.DataContext = New QuickAddFrameSectionsViewModel(library, AddressOf SectionsImported, Materials, Nothing, Nothing)}
        ' ShowDialog blocks until the user closes the window, so the vehicles dialog opens only
        ' after the sections dialog is done.
        sections.ShowDialog()

        Dim vehicles = New QuickAddVehicles With {.DataContext = New QuickAddVehiclesViewModel(library, AddressOf VehiclesImported, Nothing, Nothing)}
        vehicles.ShowDialog()
    End Sub

    Private Sub SectionsImported(sections As List(Of FrameSection), materialIndex As Integer, region As String, standard As String)
        For Each section In sections
            Console.WriteLine("Section {0}: area {1}", section.Name, section.Area)
        Next
        Console.WriteLine("Material {0}, region {1}, standard {2}", Materials(materialIndex), region, standard)
    End Sub

    Private Sub VehiclesImported(vehicles As List(Of Vehicle), region As String, standard As String)
        For Each vehicle In vehicles
            Console.WriteLine("Vehicle {0}: {1} loads", vehicle.Name, vehicle.Loads.Count)
        Next
    End Sub

End Module
