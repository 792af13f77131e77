Imports System.ComponentModel
Imports System.Windows
Imports ZENLELIX.Core.UI

''' <summary>
''' Provides a static library of global structures, utilities and functions to the application
''' </summary>
''' <remarks></remarks>
Friend Class Application
    Inherits System.Windows.Application

    Friend ReadOnly Property Info As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        <DebuggerHidden()>
        Get
            ' Builds a new AssemblyInfo on every read. It describes the assembly holding this
            ' code, which need not be the started executable.
            Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly())
        End Get
    End Property

End Class
