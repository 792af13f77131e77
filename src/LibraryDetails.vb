Option Explicit On
Imports System.Xml.Linq
Imports ZENLELIX.Core.UI

'Components of this class are for storage of predefined template geometries.The UI will create SectionDetails to match these objects.
Friend Class Region
    Inherits LibraryItem

    Friend Sub New()
    End Sub

    ''' <summary>
    ''' Unlike Library.ReadXML, no units are copied onto the standards here; only Parent is set.
    ''' </summary>
    Friend Overrides Sub ReadXML(element As XElement)
        Dim ns = XMLHelper.XMLNamespace
        For Each attrib In element.Attributes
            Select Case attrib.Name.ToString()
                Case "name"
                    Me.Name = attrib.Value
                Case "lengthUnit"
                    Me.LengthUnits = EnumHelper.GetEnumFromString(attrib.Value, LengthUnit.NotApplicable)
                Case "forceUnit"
                    Me.ForceUnits = EnumHelper.GetEnumFromString(attrib.Value, ForceUnit.NotApplicable)
            End Select
        Next
        'Read Countrys
        Dim item As ILibraryItem
        For Each elemItem As XElement In element.Elements(ns + "standard")
            ' A standard element without a name attribute throws NullReferenceException here.
            Dim name = elemItem.Attribute("name").Value
            ' Standards are keyed by name with the default case-sensitive comparer. A repeated
            ' name reads into the existing Standard instead of replacing it.
            If Not Items.ContainsKey(name) Then
                item = New Standard()
                Items.Add(name, item)
            Else
                item = Items.Item(name)
            End If
            item.Parent = Me
            item.ReadXML(elemItem)
        Next
    End Sub
End Class

Public MustInherit Class LibraryItem
    Implements ILibraryItem
    Friend Sub New()
        Initialize()
    End Sub
    ''' <summary>
    ''' Replaces Items with a new empty dictionary. Calling it after ReadXML discards every child
    ''' read so far.
    ''' </summary>
    Friend Sub Initialize()
        _Items = New Dictionary(Of String, ILibraryItem)
    End Sub
    Friend MustOverride Sub ReadXML(ByVal element As XElement) Implements ILibraryItem.ReadXML

    Public Property Name As String Implements ILibraryItem.Name
    Public Property Source As String Implements ILibraryItem.Source
    Public Property ForceUnits As ForceUnit? Implements ILibraryItem.ForceUnits
        Get
            ' An unset unit is looked up through Parent. The topmost item has no Parent, so it
            ' must have its own value or this getter throws.
            If _ForceUnits IsNot Nothing Then
                Return _ForceUnits
            Else
                Return Parent.ForceUnits
            End If
        End Get
        Set(value As ForceUnit?)
            _ForceUnits = value
        End Set
    End Property
    Private _ForceUnits As ForceUnit?
    Public Property LengthUnits As LengthUnit? Implements ILibraryItem.LengthUnits
        Get
            If _LengthUnits IsNot Nothing Then
                Return _LengthUnits
            Else
                Return Parent.LengthUnits
            End If
        End Get
        Set(value As LengthUnit?)
            _LengthUnits = value
        End Set
    End Property
    Private _LengthUnits As LengthUnit?
    Friend Property Parent As ILibraryItem Implements ILibraryItem.Parent

    Friend ReadOnly Property Items As Dictionary(Of String, ILibraryItem) Implements ILibraryItem.Items

End Class

''' <summary>
''' Container for storing library materials.
''' </summary>
''' <remarks>Library class (i.e., NOT Library.Library...) is used internally only.
'''     Use Library.ItemName for products contained directly within Library; 
'''     Use Library.log.Item for products contained within standard.log</remarks>
Public Class Library
    Inherits LibraryItem
    'This section is used to create the structure of the library. 
    Friend Sub New()
        Initialize()
    End Sub

#Region "Properties and Variables"
    'Library's Structure is defined by the following hierarchy: library -> Region -> standard(aisc2005) -> type -> section shape, 
    'materials are defined commonly under code; functions within library class will search for the value in standard in standard 
    'when it is searched for in Region. 
    Friend Property Description As String

#End Region

#Region "XML Variables"
    Friend Overrides Sub ReadXML(element As XElement)
        Dim ns = XMLHelper.XMLNamespace
        For Each attrib In element.Attributes
            Select Case attrib.Name.ToString()
                Case "name"
                    Me.Name = attrib.Value
                Case "description"
                    Me.Description = attrib.Value
                Case "lengthUnit"
                    Me.LengthUnits = EnumHelper.GetEnumFromString(attrib.Value, LengthUnit.NotApplicable)
                Case "forceUnit"
                    Me.ForceUnits = EnumHelper.GetEnumFromString(attrib.Value, ForceUnit.NotApplicable)
            End Select
        Next
        'Read Countrys
        Dim item As ILibraryItem
        For Each elemItem As XElement In element.Elements(ns + "region")
            ' A region element without a name attribute throws here. Repeated names reuse the
            ' existing Region.
            Dim name = elemItem.Attribute("name").Value
            If Not Items.ContainsKey(name) Then
                item = New Region()
                Items.Add(name, item)
            Else
                item = Items.Item(name)
            End If
            item.Parent = Me
            ' The Library's resolved units become the Region's own values before ReadXML, so a
            ' unit attribute on the region element overrides them. For a repeated region name this
            ' also resets units set by an earlier element.
            item.LengthUnits = LengthUnits
            item.ForceUnits = ForceUnits
            item.ReadXML(elemItem)
        Next
    End Sub
#End Region

End Class
