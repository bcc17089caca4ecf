Imports Intergraph.GeoMedia.PClient
Imports Newtonsoft.Json.Linq

''' <summary>
''' GeoJSON counterpart of GM2WKT2GM, with the same mapping of geometry classes to types.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)> _
<System.Runtime.InteropServices.ProgId("ObleRa.GM2GeoJSON2GM")> _
Public Module GM2GeoJSON2GM

    ''' <summary>
    ''' Reads the geometry from its storage blob and writes it as GeoJSON, the coordinates rounded
    ''' to NumDigitsAfterDecimal, Z only with IncludeZ.
    ''' </summary>
    Public Function Geometry2GeojsonObject(ByVal GeometryStorage As Object, _
            Optional ByVal NumDigitsAfterDecimal As Integer = 3, _
            Optional ByVal IncludeZ As Boolean = False) As String
        ' StorageToGeometry fills GeometryObject from the storage blob. The result then goes
        ' through the recursive Geometry2GeoJSON and is serialized with JObject.ToString.
        Dim GeometryObject As Object = Nothing
        Call New GeometryStorageServiceClass().StorageToGeometry(GeometryStorage, GeometryObject)
        Return Geometry2GeoJSON(GeometryObject, NumDigitsAfterDecimal, IncludeZ).ToString()
    End Function

    Private Function Geometry2GeoJSON(ByVal GeometryObject As Object, ByVal NumDigitsAfterDecimal As Integer, _
            ByVal IncludeZ As Boolean) As JObject
        ' The class name in Type picks the GeoJSON type. The three point classes contribute only
        ' their Origin position.
        Select Case GeometryObject.Type
            Case "PointGeometry", "OrientedPointGeometry", "TextPointGeometry"
                Return GeoJSONObject("Point", Position(GeometryObject.Origin, NumDigitsAfterDecimal, IncludeZ))

            Case "LineGeometry", "ArcGeometry", "PolylineGeometry", "CompositePolylineGeometry"
                ' Positions gives lines and arcs only their start and end, so an arc becomes a
                ' straight two-position LineString. Polylines and composites give every point in
                ' order.
                Return GeoJSONObject("LineString", Positions(GeometryObject, NumDigitsAfterDecimal, IncludeZ))

            Case "PolygonGeometry", "CompositePolygonGeometry"
                ' A plain polygon becomes a Polygon with a single ring and no holes.
                Return GeoJSONObject("Polygon", New JArray From {Positions(GeometryObject, NumDigitsAfterDecimal, IncludeZ)})

            Case "BoundaryGeometry"
                ' The exterior is the first ring and each hole a further one.
                Dim Rings As New JArray From {Positions(GeometryObject.Exterior, NumDigitsAfterDecimal, IncludeZ)}
                For Each Hole As Object In GeometryObject.Holes
                    Rings.Add(Positions(Hole, NumDigitsAfterDecimal, IncludeZ))
                Next
                Return GeoJSONObject("Polygon", Rings)

            Case "GeometryCollection"
                Dim Members As New JArray
                ' Members are converted recursively before the collection type is examined, so an
                ' unsupported member throws first.
                For Each Member As Object In GeometryObject
                    Members.Add(Geometry2GeoJSON(Member, NumDigitsAfterDecimal, IncludeZ))
                Next
                Dim CollectionType As GeometryType = GetGeometryCollectionType(GeometryObject)
                ' When GetGeometryCollectionType reports Point, LineString or Polygon, the
                ' converted members are reduced to their coordinate arrays. The type name is built
                ' from the enum name, so GeometryType.LineString gives "MultiLineString". Any
                ' other result keeps the whole members under "geometries".
                Select Case CollectionType
                    Case GeometryType.Point, GeometryType.LineString, GeometryType.Polygon
                        Return GeoJSONObject("Multi" & CollectionType.ToString, New JArray(Members.Select(Function(Member) Member("coordinates"))))
                    Case Else
                        Return New JObject(New JProperty("type", "GeometryCollection"), New JProperty("geometries", Members))
                End Select

            Case "RasterGeometry", "RectangleGeometry"
                ' Raster and rectangle geometries raise the not-supported message, and any other
                ' Type raises the unknown-type message.
                Throw New Exception(My.Resources.GM2WKT2GM.errmsgNotSupportedGeometryType)

            Case Else
                Throw New Exception(My.Resources.GM2WKT2GM.errmsgUnknownGeometryType)
        End Select
    End Function

    Private Function GeoJSONObject(ByVal GeoJSONType As String, ByVal Coordinates As JArray) As JObject
        Return New JObject(New JProperty("type", GeoJSONType), New JProperty("coordinates", Coordinates))
    End Function

    ''' <summary>The points of a line, an arc, a polyline, a polygon or a composite, in order.</summary>
    Private Function Positions(ByVal GeometryObject As Object, ByVal NumDigitsAfterDecimal As Integer, _
            ByVal IncludeZ As Boolean) As JArray
        Dim Result As New JArray
        Select Case GeometryObject.Type
            Case "LineGeometry", "ArcGeometry"
                Result.Add(Position(GeometryObject.Start, NumDigitsAfterDecimal, IncludeZ))
                Result.Add(Position(GeometryObject.End, NumDigitsAfterDecimal, IncludeZ))
            Case "PolylineGeometry", "PolygonGeometry"
                For Each GMPoint As Object In GeometryObject.Points
                    Result.Add(Position(GMPoint, NumDigitsAfterDecimal, IncludeZ))
                Next
            ' Any other type, such as a composite, is treated as a collection. Each member's
            ' positions are appended in member order, because Merge on a JArray concatenates
            ' arrays by default.
            Case Else
                For Each Member As Object In GeometryObject
                    Result.Merge(Positions(Member, NumDigitsAfterDecimal, IncludeZ))
                Next
        End Select
        Return Result
    End Function

    Private Function Position(ByVal GMPoint As Object, ByVal NumDigitsAfterDecimal As Integer, ByVal IncludeZ As Boolean) As JArray
        ' Negative digit counts are clamped to 0. Math.Round on Decimal accepts at most 28 digits,
        ' so larger values raise an error.
        Dim Digits As Integer = Math.Max(NumDigitsAfterDecimal, 0)
        ' Rounding goes through Decimal, so it works on decimal digits rather than the binary
        ' double. With the default to-even rule, 2.0005 at 3 digits gives 2.0 and 2.0015 gives
        ' 2.002.
        Dim Result As New JArray(CDbl(Math.Round(CDec(GMPoint.X), Digits)), CDbl(Math.Round(CDec(GMPoint.Y), Digits)))
        ' Z becomes a third position value only when IncludeZ is set.
        If IncludeZ Then Result.Add(CDbl(Math.Round(CDec(GMPoint.Z), Digits)))
        Return Result
    End Function

    ''' <summary>
    ''' Reads GeoJSON by writing it as WKT for WKT2Geometry, so both make the same classes. A type
    ''' that WKT2Geometry doesn't know gives Nothing; a text that can't be read raises the syntax
    ''' message.
    ''' </summary>
    Public Function GeoJSON2Geometry(ByVal GeoJSONString As String) As Object
        Dim WKTString As String
        ' Parsing and the GeoJSON-to-WKT conversion share one Try, so malformed JSON, a missing
        ' member or an empty coordinates array all surface as the syntax message. Errors from
        ' WKT2Geometry pass through unchanged.
        Try
            WKTString = GeoJSON2WKT(JObject.Parse(GeoJSONString))
        Catch ex As Exception
            Throw New Exception(My.Resources.GM2WKT2GM.errmsgNonvalidWKTSyntax)
        End Try
        Return WKT2Geometry(WKTString)
    End Function

    Private Function GeoJSON2WKT(ByVal GeoJSON As JToken) As String
        Dim GeoJSONType As String = CStr(GeoJSON("type"))
        ' A GeometryCollection is written as its members' WKT joined by commas, each produced by
        ' this same function.
        If GeoJSONType = "GeometryCollection" Then
            Return "GEOMETRYCOLLECTION (" & String.Join(",", GeoJSON("geometries").Select(AddressOf GeoJSON2WKT)) & ")"
        End If
        Dim Coordinates As String = Coordinates2WKT(GeoJSON("coordinates"))
        ' A point's coordinates are a bare position, which WKT puts in parentheses.
        If GeoJSONType = "Point" Then Coordinates = "(" & Coordinates & ")"
        ' For example, {"type":"LineString","coordinates":[[0,0],[1,2]]} gives "LINESTRING (0 0,1
        ' 2)", and a Point at [1,2] gives "POINT (1 2)".
        Return GeoJSONType.ToUpper & " " & Coordinates
    End Function

    Private Function Coordinates2WKT(ByVal Coordinates As JToken) As String
        ' A position is recognized by its first element not being an array. Each outer array level
        ' adds one pair of parentheses, so a Polygon ring comes out as ((0 0,1 0,0 0)).
        If Coordinates.First.Type <> JTokenType.Array Then
            ' The "R" format with the invariant culture writes a round-trippable number with a dot
            ' as decimal separator, whatever the user's locale.
            Return String.Join(" ", Coordinates.Select(Function(Value) Value.Value(Of Double)().ToString("R", CultureInfo.InvariantCulture)))
        End If
        Return "(" & String.Join(",", Coordinates.Select(AddressOf Coordinates2WKT)) & ")"
    End Function

End Module
