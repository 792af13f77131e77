Imports System.Globalization
Imports System.Xml.Schema
Imports System.Xml.Linq
Imports System.Xml
Imports System.Reflection
Partial Public Class XMLHelper

    ''' <summary>
    ''' Element names are matched in this namespace, and the schema is added under it in
    ''' IsXMLLibraryFileValid.
    ''' </summary>
    Friend Shared ReadOnly Property XMLNamespace() As XNamespace
        Get
            Return "http://www.alrirex.com"
        End Get
    End Property

    ''' <summary>
    ''' Shared across all instances, so it holds the name of the file most recently passed to
    ''' ReadFile by any instance.
    ''' </summary>
    Friend Shared ReadOnly Property CurrentLibraryBeingImported As String
        Get
            Return _CurrentLibraryBeingImported
        End Get
    End Property


    Private _Library As Library

    ''' <summary>
    ''' Files from every existing folder are read into one Library. Nothing is returned only when no
    ''' folder exists. An existing folder with no files still returns _Library, which can then be
    ''' Nothing.
    ''' </summary>
    Public Function ReadFilesInFolders(folders As String()) As Library

        Dim files As List(Of String) = Nothing
        Dim foundFiles = False

        For Each folder In folders

            If IO.Directory.Exists(folder) Then
                files = IO.Directory.GetFiles(folder, "*.XML").ToList()
            Else
                files = Nothing
            End If

            If files IsNot Nothing Then
                Me.ReadFiles(files)
                foundFiles = True
            End If

        Next

        If foundFiles = True Then
            Return _Library
        Else
            Return Nothing
        End If

    End Function

    Friend Sub ReadFiles(files As List(Of String))

        For Each file In files

            ReadFile(file)

        Next

    End Sub

    Private _CurrentFileBeingValidated As String
    Private _ValidationErrorMessage As String

    Private Shared _CurrentLibraryBeingImported As String

    Private Sub ReadFile(filename As String)

        Dim libraryDocument = New XDocument

        'validate the XML file
        If IsXMLLibraryFileValid(filename) = False Then

            'not a valid XML library file, show message and skip it
            MsgBox(_ValidationErrorMessage)
            Exit Sub

        End If

        'good, proceed to read the file
        '===============

        'load
        Using reader = XmlReader.Create(filename)
            libraryDocument = XDocument.Load(reader)
        End Using

        'keep for documentation later
        _CurrentLibraryBeingImported = IO.Path.GetFileName(filename)

        'if main library does not exist then create it.
        If _Library Is Nothing Then
            _Library = New Library
        End If

        'If value is not passed as libraryDocument.Root leaves an empty Root node in the lib file

        'proceed with the reads
        _Library.ReadXML(libraryDocument.Root)

    End Sub


    Private Function IsXMLLibraryFileValid(filename As String) As Boolean
        Dim schema As New XmlDocument
        Dim validateHandler = New ValidationEventHandler(AddressOf ValidationEventHandler)

        _ValidationErrorMessage = String.Empty
        _CurrentFileBeingValidated = filename

        'if there is a problem with the XML document the ValidationHandler will set this error message to something different.
        If IO.File.Exists(filename) Then

            ' With no resolver, loading does not fetch external resources such as DTDs.
            schema.XmlResolver = Nothing
            Try
                schema.Load(filename)
            Catch ex As Exception When TypeOf ex Is XmlException OrElse TypeOf ex Is IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
                ' A file that is not well-formed or can't be read is refused like one that fails the schema.
                _ValidationErrorMessage = String.Format("The XML library file {0} could not be read. {1}", filename, ex.Message)
                Return False
            End Try
            ' The schema file is expected in a Libraries folder beside the executing assembly, and
            ' it is loaded again for each file.
            schema.Schemas.Add(XMLNamespace.NamespaceName, IO.Path.Combine(IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location), "Libraries", "ZenleLixLibrary.xsd"))
            schema.Validate(validateHandler)

            ' Only the last message is kept. A warning fails validation just as an error does.
            If _ValidationErrorMessage = String.Empty Then
                Return True
            Else
                Return False
            End If

        Else
            _ValidationErrorMessage = String.Format("The XML library file {0} does not exist.", filename)
            Return False
        End If

    End Function

    Private Sub ValidationEventHandler(sender As [Object], e As ValidationEventArgs)

        Select Case e.Severity
            Case XmlSeverityType.Error
                _ValidationErrorMessage = String.Format("The XML library file {0} contains an error. Please check the content against the schema file for the following error. {1}", _CurrentFileBeingValidated, e.Message)
            Case XmlSeverityType.Warning
                _ValidationErrorMessage = String.Format("The XML library file {0} has a potential issue. Please check the content against the schema file for the following warning. {1}", _CurrentFileBeingValidated, e.Message)
        End Select

    End Sub

    Friend Shared Function ConvertStringToDouble(xmlString As String) As Double

        ' Invariant culture makes "1.5" parse the same under any machine locale. Null, empty or
        ' non-numeric text throws.
        Return Double.Parse(xmlString, CultureInfo.InvariantCulture)

    End Function

End Class
