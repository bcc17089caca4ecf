' Stand-in for the host GIS's application and map view library (PView), which can't be had
' here: the application object, its map window, the style service and the preview service, the
' map renderer's stand-in, which keeps what is appended and writes a line for each geometry to
' standard output. See the README.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary

Namespace Intergraph.GeoMedia.PView

    Public Enum StyleUnitTypeConstants
        gmsutPoint = 1
    End Enum

    <Serializable>
    Public Class StyleProperty
        Public Property Value As Object
    End Class

    <Serializable>
    Public Class StyleProperties
        Friend ReadOnly Properties As New Dictionary(Of String, StyleProperty)

        Default Public ReadOnly Property Item(ByVal Name As String) As StyleProperty
            Get
                Return Properties(Name)
            End Get
        End Property
    End Class

    ''' <summary>0-based, as the style tree is walked.</summary>
    <Serializable>
    Public Class StyleDefinitions
        Friend ReadOnly Definitions As New List(Of StyleDefinition)

        Default Public ReadOnly Property Item(ByVal Index As Integer) As StyleDefinition
            Get
                Return Definitions(Index)
            End Get
        End Property

        Public Sub Remove(ByVal Index As Integer)
            Definitions.RemoveAt(Index)
        End Sub
    End Class

    <Serializable>
    Public Class StyleDefinition
        Public ReadOnly Property StyleDefinitions As New StyleDefinitions
        Public ReadOnly Property StyleProperties As New StyleProperties

        Friend Sub New(ByVal PropertyNames() As String, ParamArray Children() As StyleDefinition)
            For Each Name As String In PropertyNames
                StyleProperties.Properties(Name) = New StyleProperty
            Next
            StyleDefinitions.Definitions.AddRange(Children)
        End Sub

        ''' <summary>A deep copy.</summary>
        Public Function Copy() As StyleDefinition
            Using Stream As New MemoryStream
                Dim Formatter As New BinaryFormatter
                Formatter.Serialize(Stream, Me)
                Stream.Position = 0
                Return CType(Formatter.Deserialize(Stream), StyleDefinition)
            End Using
        End Function

        ''' <summary>The first Color found, depth first.</summary>
        Friend Function FindColor() As Object
            If StyleProperties.Properties.ContainsKey("Color") Then Return StyleProperties("Color").Value
            For Each Child As StyleDefinition In StyleDefinitions.Definitions
                Dim Found As Object = Child.FindColor()
                If Found IsNot Nothing Then Return Found
            Next
            Return Nothing
        End Function
    End Class

    <ProgId("GeoMedia.StyleService")>
    Public Class StyleService
        Private Shared ReadOnly LineProperties() As String = {"Color", "Width", "UnitType"}

        Public Sub GetStyle(ByVal Name As String, ByRef Definition As StyleDefinition)
            Select Case Name
                Case "Compound Style"
                    Definition = New StyleDefinition({},
                        New StyleDefinition({}, New StyleDefinition({},
                            New StyleDefinition({}, New StyleDefinition(LineProperties)),
                            New StyleDefinition(LineProperties))),
                        New StyleDefinition({}, New StyleDefinition(LineProperties)),
                        New StyleDefinition({}, New StyleDefinition({"OverrideColor", "Size", "UnitType", "Translucency"})))
                Case "Text Style"
                    Definition = New StyleDefinition({"Color", "UnitType", "FontBold", "FontSize"})
                Case Else
                    Throw New ArgumentException(Name)
            End Select
        End Sub
    End Class

    ''' <summary>The map view holds the geometries that the preview service draws.</summary>
    Public Class MapView
        Public ReadOnly Property Geometries As New List(Of Object)
    End Class

    <ProgId("GeoMedia.GeometryDigitizeService")>
    Public Class GeometryDigitizeService
        Public Property MapView As MapView

        Public Sub RemoveAllGeometries()
            If MapView IsNot Nothing Then MapView.Geometries.Clear()
        End Sub

        Public Sub AppendGeometry(ByVal Geometry As Object, ByVal Style As StyleDefinition,
                                  Optional ByVal DisplayMatrix As Object = Nothing, Optional ByVal Locatable As Boolean = True)
            MapView.Geometries.Add(Geometry)
            ' Before the editor has defined its styles, the map draws in its default style.
            Console.WriteLine("Preview: " & Geometry.Type & " " & If(Style Is Nothing, "default", CType(Style.FindColor(), Color).Name))
        End Sub
    End Class

    Public Class Window
        Public Property Type As String = "MapWindow"
        Public ReadOnly Property MapView As New MapView
    End Class

    Public Class UnitFormatSpec
        Public Property ProjPrec As Integer = 3
        Public Property GeogPrec As Integer = 8
        Public Property GeocPrec As Integer = 3
    End Class

    Public Class RefSpaceMgr
        Public ReadOnly Property UnitFormatSpec As New UnitFormatSpec
    End Class

    Public Class CoordSystem
        ''' <summary>0 projected, 1 geographic, 2 geocentric.</summary>
        Public Property BaseStorageType As Integer
        Public ReadOnly Property RefSpaceMgr As New RefSpaceMgr
    End Class

    Public Class CoordSystemsMgr
        Public ReadOnly Property CoordSystem As New CoordSystem
    End Class

    Public Class Document
        Public ReadOnly Property CoordSystemsMgr As New CoordSystemsMgr
    End Class

    ''' <summary>The host's application object, as ObleRa reaches it late-bound.</summary>
    Public Class Application
        Public Property AppMainhWnd As Integer = 1
        Public Property ActiveWindow As New Window
        Public ReadOnly Property Document As New Document

        Public Function CreateService(ByVal ProgId As String) As Object
            Return CreateObject(ProgId)
        End Function
    End Class

End Namespace
