' Stand-in for the host GIS's geometry library (PBasic), which can't be had here: plain
' serializable geometry classes with the members that ObleRa calls. See the README.
Imports System.Runtime.InteropServices

Namespace Intergraph.GeoMedia.PBasic

    <Serializable, ProgId("GeoMedia.Point")>
    Public Class point
        Public Property X As Double
        Public Property Y As Double
        Public Property Z As Double
    End Class

    <Serializable, ProgId("GeoMedia.Vector")>
    Public Class Vector
        Public Property I As Double
        Public Property J As Double
        Public Property K As Double
    End Class

    ''' <summary>A 1-based list: Add inserts before the position given, or appends.</summary>
    <Serializable>
    Public MustInherit Class ItemList
        Implements IEnumerable
        Private ReadOnly Items As New List(Of Object)

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Object
            Get
                Return Items(Index - 1)
            End Get
        End Property

        Public Sub Add(ByVal Element As Object, Optional ByVal Before As Object = Nothing)
            If Before Is Nothing Then
                Items.Add(Element)
            Else
                Items.Insert(CInt(Before) - 1, Element)
            End If
        End Sub

        Public Sub Remove(ByVal Index As Integer)
            Items.RemoveAt(Index - 1)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    <Serializable, ProgId("GeoMedia.Points")>
    Public Class Points
        Inherits ItemList
    End Class

    ''' <summary>Every geometry names its class in Type.</summary>
    <Serializable>
    Public MustInherit Class Geometry
        Public ReadOnly Property Type As String
            Get
                Return Me.GetType().Name
            End Get
        End Property
    End Class

    <Serializable>
    Public MustInherit Class GeometryList
        Inherits ItemList
        Public ReadOnly Property Type As String
            Get
                Return Me.GetType().Name
            End Get
        End Property
    End Class

    <Serializable, ProgId("GeoMedia.GeometryCollection")>
    Public Class GeometryCollection
        Inherits GeometryList
    End Class

    <Serializable, ProgId("GeoMedia.CompositePolylineGeometry")>
    Public Class CompositePolylineGeometry
        Inherits GeometryList
    End Class

    <Serializable, ProgId("GeoMedia.CompositePolygonGeometry")>
    Public Class CompositePolygonGeometry
        Inherits GeometryList
    End Class

    <Serializable, ProgId("GeoMedia.PointGeometry")>
    Public Class PointGeometry
        Inherits Geometry
        Public Property Origin As New point
    End Class

    <Serializable, ProgId("GeoMedia.OrientedPointGeometry")>
    Public Class OrientedPointGeometry
        Inherits Geometry
        Public Property Origin As New point
        Public Property Orientation As New Vector With {.I = 1}
    End Class

    <Serializable, ProgId("GeoMedia.TextPointGeometry")>
    Public Class TextPointGeometry
        Inherits Geometry
        Public Property Origin As New point
        Public Property Text As String = ""
        Public Property Rotation As Double
        Public Property Alignment As Integer
    End Class

    <Serializable, ProgId("GeoMedia.LineGeometry")>
    Public Class LineGeometry
        Inherits Geometry
        Public Property Start As New point
        Public Property [End] As New point
    End Class

    <Serializable, ProgId("GeoMedia.ArcGeometry")>
    Public Class ArcGeometry
        Inherits Geometry
        Public Property Start As New point
        Public Property [End] As New point
        Public Property Radius As Double
        Public Property GreaterThanPi As Boolean
        Public Property Normal As New Vector With {.K = 1}
    End Class

    <Serializable, ProgId("GeoMedia.PolylineGeometry")>
    Public Class PolylineGeometry
        Inherits Geometry
        Public ReadOnly Property Points As New Points
    End Class

    <Serializable, ProgId("GeoMedia.PolygonGeometry")>
    Public Class PolygonGeometry
        Inherits Geometry
        Public ReadOnly Property Points As New Points
    End Class

    <Serializable, ProgId("GeoMedia.BoundaryGeometry")>
    Public Class BoundaryGeometry
        Inherits Geometry
        Public Property Exterior As Object
        Public ReadOnly Property Holes As New GeometryCollection
    End Class

    <Serializable, ProgId("GeoMedia.RectangleGeometry")>
    Public Class RectangleGeometry
        Inherits Geometry
        Public Property Origin As New point
        Public Property Width As Double
        Public Property Height As Double
        Public Property Rotation As Double
    End Class

    <Serializable, ProgId("GeoMedia.RasterGeometry")>
    Public Class RasterGeometry
        Inherits Geometry
        Public Property FileName As String = ""
    End Class

End Namespace
