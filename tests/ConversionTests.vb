''' <summary>
''' The conversion modules: each geometry kind to WKT or GeoJSON and back, and their errors.
''' </summary>
Public Class ConversionTests

    ''' <summary>
    ''' Each text is in the exact form Geometry2WKT writes with one decimal, including the CRLF
    ''' before each collection member, so a round trip can be compared as a string.
    ''' </summary>
    Private Shared ReadOnly Kinds() As String = {
        "Point (1.0 2.0)",
        "LineString (0.0 0.0, 1.0 1.0, 2.0 0.5)",
        "Polygon ((0.0 0.0, 10.0 0.0, 10.0 10.0, 0.0 0.0))",
        "Polygon ((0.0 0.0, 10.0 0.0, 10.0 10.0, 0.0 0.0), (1.0 1.0, 2.0 1.0, 2.0 2.0, 1.0 1.0))",
        "MultiPoint ((1.0 2.0), (3.0 4.0))",
        "MultiLineString ((0.0 0.0, 1.0 1.0), (2.0 2.0, 3.0 3.0))",
        "MultiPolygon (((0.0 0.0, 1.0 0.0, 1.0 1.0, 0.0 0.0)), ((5.0 5.0, 6.0 5.0, 6.0 6.0, 5.0 5.0)))",
        "GeometryCollection (" & vbCrLf & "Point (1.0 2.0)," & vbCrLf & "LineString (0.0 0.0, 1.0 1.0))"}

    <Fact>
    Public Sub EveryKindGoesToWKTAndBack()
        Dim Types As New List(Of String)
        For Each WKT As String In Kinds
            Dim Geometry = WKT2Geometry(WKT)
            Types.Add(Geometry.Type)
            Assert.Equal(WKT, Geometry2WKT(Geometry, 1))
        Next
        ' A point becomes an oriented point, a polygon with holes becomes a BoundaryGeometry, and
        ' each multi kind becomes a GeometryCollection, yet each is written back under its own WKT
        ' name.
        Assert.Equal({"OrientedPointGeometry", "PolylineGeometry", "PolygonGeometry", "BoundaryGeometry", "GeometryCollection", "GeometryCollection", "GeometryCollection", "GeometryCollection"}, Types)
        ' Lower-case input is read; the second argument sets two decimals and True adds the Z
        ' value.
        Assert.Equal("Point Z (1.00 2.00 3.00)", Geometry2WKT(WKT2Geometry("point z (1 2 3)"), 2, True))
    End Sub

    <Fact>
    Public Sub EveryKindGoesToGeoJSONAndBack()
        Dim Types As New List(Of String)
        For Each WKT As String In Kinds
            Dim GeoJSON = Geometry2GeojsonObject(Host.Blob(WKT2Geometry(WKT)), 1)
            Types.Add(Newtonsoft.Json.Linq.JObject.Parse(GeoJSON)("type"))
            Assert.Equal(WKT, Geometry2WKT(GeoJSON2Geometry(GeoJSON), 1))
        Next
        ' GeoJSON gives each multi kind its own type, and the polygon with a hole is still a
        ' Polygon.
        Assert.Equal({"Point", "LineString", "Polygon", "Polygon", "MultiPoint", "MultiLineString", "MultiPolygon", "GeometryCollection"}, Types)
    End Sub

    <Fact>
    Public Sub TextsKeepTheDotUnderACultureWithADecimalComma()
        Dim Culture = Threading.Thread.CurrentThread.CurrentCulture
        ' German formatting uses a decimal comma and a dot between thousands; both directions must
        ' still use plain dots, and 1000.2 shows that no grouping gets in.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Dim WKT = "LineString (0.5 1.0, 2.0 1000.2)"
            Assert.Equal(WKT, Geometry2WKT(WKT2Geometry(WKT), 1))
            Assert.Equal(WKT, Geometry2WKT(GeoJSON2Geometry(Geometry2GeojsonObject(Host.Blob(WKT2Geometry(WKT)), 1)), 1))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Culture
        End Try
    End Sub

    <Fact>
    Public Sub GeoJSONRoundsAndWritesZOnlyWhenAsked()
        Dim Line As New LineGeometry
        Line.Start.X = 1.26
        Line.End.Z = 7
        ' With one decimal, 1.26 becomes 1.3, and True gives each position a third value; with
        ' precision 0 and no flag, 1.26 is written as 1.0 and the Z of 7 is dropped.
        Assert.Equal("[[1.3,0.0,0.0],[0.0,0.0,7.0]]", Newtonsoft.Json.Linq.JObject.Parse(Geometry2GeojsonObject(Host.Blob(Line), 1, True))("coordinates").ToString(Newtonsoft.Json.Formatting.None))
        Assert.Equal("[[1.0,0.0],[0.0,0.0]]", Newtonsoft.Json.Linq.JObject.Parse(Geometry2GeojsonObject(Host.Blob(Line), 0))("coordinates").ToString(Newtonsoft.Json.Formatting.None))
    End Sub

    <Fact>
    Public Sub BrokenTextsAndUnsupportedKindsRaiseTheirMessages()
        Assert.Equal("The geometry text is not valid.", Assert.ThrowsAny(Of Exception)(Function() WKT2Geometry("POLYGON ((0 0, 1 x")).Message)
        Assert.Equal("The geometry text is not valid.", Assert.ThrowsAny(Of Exception)(Function() GeoJSON2Geometry("{""type"": ""Point"", ""coordinates"": [1,")).Message)
        Assert.Equal("The geometry text is not valid.", Assert.ThrowsAny(Of Exception)(Function() GeoJSON2Geometry("{""type"": ""Point""}")).Message)
        ' An unknown GeoJSON type gives Nothing instead of the error raised for cut-off text or
        ' missing coordinates.
        Assert.Null(GeoJSON2Geometry("{""type"": ""Circle"", ""coordinates"": [[1, 2]]}"))
        ' Rectangles and rasters are kinds the writers don't handle, in WKT and in GeoJSON alike.
        Assert.Equal("The geometry type is not supported.", Assert.ThrowsAny(Of Exception)(Function() Geometry2WKT(New RectangleGeometry)).Message)
        Assert.Equal("The geometry type is not supported.", Assert.ThrowsAny(Of Exception)(Function() Geometry2GeojsonObject(Host.Blob(New RasterGeometry))).Message)
    End Sub

End Class
