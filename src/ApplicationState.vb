Imports System.Runtime.CompilerServices

''' <summary>
''' Provides some global state across applications
''' </summary>
<Extension>
Friend Module ApplicationState

    ''' <summary>
    ''' Stores a flag indicating if the application is executing in design mode.
    ''' </summary>
    Private isInDesignMode As Boolean?


End Module
