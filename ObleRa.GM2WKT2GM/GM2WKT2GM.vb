' Converts GeoMedia geometry objects to WKT text and back. Geometry2WKT dispatches on the
' late-bound Type name and writes the WKT keyword. SimpleGeometry2WKT builds the bracketed
' coordinate lists, calling Point2WKT for each vertex, and GetGeometryCollectionType decides
' whether a collection is written as a Multi type or a GeometryCollection. WKT2Geometry first runs
' GetWKTTypeAndCleanWKTData, which upper-cases the text, splits off the keyword and marks sibling
' parts with "|"; it then creates objects through CreateObject, recursing on rebuilt WKT strings
' for rings and members. GeoMedia collections are indexed from 1 throughout.
Imports Intergraph.GeoMedia.PBasic

<System.Runtime.InteropServices.ComVisible(True)> _
<System.Runtime.InteropServices.ProgId("ObleRa.GM2WKT2GM")> _
Public Module GM2WKT2GM


    ''' <summary>
    ''' Rounds every coordinate to NumDigitsAfterDecimal places and writes a third ordinate only
    ''' when IncludeZ is set. The keyword comes out in mixed case, e.g. "Point Z (1.000 2.000
    ''' 3.000)", which WKT2Geometry still reads because it upper-cases its input.
    ''' </summary>
    Public Function Geometry2WKT(ByVal GeometryObject As Object, _
            Optional ByVal NumDigitsAfterDecimal As Integer = 3, _
            Optional ByVal IncludeZ As Boolean = False) As String

        Dim outWKTstring As String = ""

        ' Nothing yields an empty string rather than an error.
        If IsNothing(GeometryObject) Then
            Return outWKTstring
        End If

        ' The tag only labels the output; Point2WKT decides separately, from the same flag,
        ' whether Z values are written.
        Dim strZdesignator As String = IIf(IncludeZ, "Z ", "")

        Select Case GeometryObject.Type
            Case "PointGeometry", "OrientedPointGeometry", "TextPointGeometry"
                outWKTstring &= "Point " & strZdesignator & "(" & SimpleGeometry2WKT(GeometryObject, _
                        NumDigitsAfterDecimal, IncludeZ) & ")"

            Case "LineGeometry", "ArcGeometry", "PolylineGeometry", "CompositePolylineGeometry"
                outWKTstring &= "LineString " & strZdesignator & "(" & SimpleGeometry2WKT(GeometryObject, _
                                NumDigitsAfterDecimal, IncludeZ) & ")"

            Case "PolygonGeometry", "CompositePolygonGeometry", "BoundaryGeometry"
                outWKTstring &= "Polygon " & strZdesignator & "(" & SimpleGeometry2WKT(GeometryObject, _
                                NumDigitsAfterDecimal, IncludeZ) & ")"

            Case "GeometryCollection"
                Dim i, j As Integer
                ' A single kind becomes a Multi type; mixed kinds (Point Or LineString = 3) or no
                ' recognised kind (0) fall to Case Else.
                Select Case GetGeometryCollectionType(GeometryObject)
                    Case GeometryType.Point, GeometryType.Polygon, GeometryType.LineString
                        ' The enum name supplies the suffix, so Point gives "MultiPoint ((1.000
                        ' 2.000), (3.000 4.000))"; a polygon member already brings its ring
                        ' parentheses, giving "((ring))".
                        outWKTstring &= "Multi" & GetGeometryCollectionType(GeometryObject).ToString & " " & strZdesignator & "("
                        ' Items 1 to Count-1 get a trailing ", " and the last one closes both
                        ' brackets, so no separator dangles.
                        For i = 1 To GeometryObject.Count - 1
                            outWKTstring &= "(" & SimpleGeometry2WKT(GeometryObject.Item(i), NumDigitsAfterDecimal, IncludeZ) & _
                                "), "
                        Next
                        outWKTstring &= "(" & SimpleGeometry2WKT( _
                                GeometryObject.Item(GeometryObject.Count), NumDigitsAfterDecimal, IncludeZ) & "))"

                    Case Else 'if collection contains mix of geometries
                        ' Each member is written in full by a recursive call and followed by a
                        ' comma and line break; WKT2Geometry later drops the line breaks and
                        ' splits on a comma followed by a letter.
                        outWKTstring &= "GeometryCollection " & strZdesignator & "(" & vbCrLf
                        For j = 1 To GeometryObject.Count - 1
                            outWKTstring &= Geometry2WKT(GeometryObject.Item(j), NumDigitsAfterDecimal, IncludeZ) & "," & vbCrLf
                        Next
                        outWKTstring &= Geometry2WKT(GeometryObject.Item(GeometryObject.Count), NumDigitsAfterDecimal, IncludeZ) & ")"
                End Select

            ' Raster and rectangle geometries throw the not-supported message; any other unlisted
            ' type name throws the unknown-type message.
            Case "RasterGeometry", "RectangleGeometry"
                Throw New Exception(My.Resources.GM2WKT2GM.errmsgNotSupportedGeometryType)

            Case Else
                Throw New Exception(My.Resources.GM2WKT2GM.errmsgUnknownGeometryType)
        End Select

        Return outWKTstring

    End Function

    ''' <summary>
    ''' Returns only the coordinate text inside the outer type brackets, without the keyword.
    ''' Composite types recurse into their members, so each member contributes its own list.
    ''' </summary>
    Private Function SimpleGeometry2WKT(ByVal GeometryObject As Object, _
        ByVal NumDigitsAfterDecimal As Integer, _
        ByVal IncludeZ As Boolean) As String

        Select Case GeometryObject.Type
            Case "PointGeometry", "OrientedPointGeometry", "TextPointGeometry"
                Return Point2WKT(GeometryObject.Origin, NumDigitsAfterDecimal, IncludeZ)

            ' Only the end points are written, so an arc becomes a straight two-vertex segment.
            Case "LineGeometry", "ArcGeometry"
                Return Point2WKT(GeometryObject.Start, NumDigitsAfterDecimal, IncludeZ) & ", " & _
                    Point2WKT(GeometryObject.End, NumDigitsAfterDecimal, IncludeZ)

            Case "PolylineGeometry"
                Dim i As Integer, strSimpleWKT As String = ""
                For i = 1 To GeometryObject.Points.Count - 1
                    strSimpleWKT &= (Point2WKT(GeometryObject.Points(i), NumDigitsAfterDecimal, IncludeZ)) & ", "
                Next
                Return strSimpleWKT & (Point2WKT(GeometryObject.Points(GeometryObject.Points.Count), _
                        NumDigitsAfterDecimal, IncludeZ))

            ' Member lists are joined with ", ", so where one member ends at the next one's start,
            ' that vertex appears twice.
            Case "CompositePolylineGeometry"
                Dim i As Integer, strSimpleWKT As String = ""
                For i = 1 To GeometryObject.Count - 1
                    strSimpleWKT &= (SimpleGeometry2WKT(GeometryObject.Item(i), NumDigitsAfterDecimal, IncludeZ)) & ", "
                Next
                Return strSimpleWKT & (SimpleGeometry2WKT( _
                       GeometryObject.Item(GeometryObject.Count), NumDigitsAfterDecimal, IncludeZ))

            ' A simple polygon is one ring and carries its own ring parentheses: "(x1 y1, x2 y2,
            ' ...)".
            Case "PolygonGeometry"
                Dim i As Integer, strSimpleWKT As String = "("
                For i = 1 To GeometryObject.Points.Count - 1
                    strSimpleWKT &= (Point2WKT(GeometryObject.Points(i), NumDigitsAfterDecimal, IncludeZ)) & ", "
                Next
                Return strSimpleWKT & (Point2WKT(GeometryObject.Points(GeometryObject.Points.Count), _
                        NumDigitsAfterDecimal, IncludeZ) & ")")

            ' All member lists go, in order, into a single ring inside one pair of parentheses.
            Case "CompositePolygonGeometry"
                Dim i As Integer, strSimpleWKT As String = "("
                For i = 1 To GeometryObject.Count - 1
                    strSimpleWKT &= (SimpleGeometry2WKT(GeometryObject.Item(i), NumDigitsAfterDecimal, IncludeZ)) & ", "
                Next
                Return strSimpleWKT & (SimpleGeometry2WKT( _
                       GeometryObject.Item(GeometryObject.Count), NumDigitsAfterDecimal, IncludeZ) & ")")

            ' The exterior and each hole add their own ring parentheses, giving "(exterior),
            ' (hole1), ..."; with no holes only the exterior ring is returned.
            Case "BoundaryGeometry"
                Dim i As Integer, strSimpleWKT As String = _
                    SimpleGeometry2WKT(GeometryObject.Exterior, NumDigitsAfterDecimal, IncludeZ)
                For i = 1 To GeometryObject.Holes.Count
                    strSimpleWKT &= ", " & (SimpleGeometry2WKT(GeometryObject.Holes.Item(i), _
                        NumDigitsAfterDecimal, IncludeZ))
                Next
                Return strSimpleWKT

            Case "RasterGeometry", "RectangleGeometry"
                Throw New Exception(My.Resources.GM2WKT2GM.errmsgNotSupportedGeometryType)

            ' Unlisted types give an empty list here rather than an error.
            Case Else
                Return ""
        End Select

    End Function

    Private Function Point2WKT(ByVal GMPoint As point, ByVal NumDigitsAfterDecimal As Integer, _
            ByVal IncludeZ As Boolean) As String

        ' Builds "0." plus N zeros: 3 gives "0.000", so 12.34567 prints as "12.346". Zero or a
        ' negative count gives "0", which rounds to whole numbers, and Left caps the count at the
        ' 27 zeros available.
        Dim FormatString As String = If(NumDigitsAfterDecimal > 0, _
            "0." & Left("000000000000000000000000000", NumDigitsAfterDecimal), "0")

        ' WKT writes a dot as the decimal separator, whatever the culture.
        If IncludeZ Then
            Return GMPoint.X.ToString(FormatString, CultureInfo.InvariantCulture) & " " & GMPoint.Y.ToString(FormatString, CultureInfo.InvariantCulture) & _
                    " " & GMPoint.Z.ToString(FormatString, CultureInfo.InvariantCulture)
        Else
            Return GMPoint.X.ToString(FormatString, CultureInfo.InvariantCulture) & " " & GMPoint.Y.ToString(FormatString, CultureInfo.InvariantCulture)
        End If
    End Function

    ''' <summary>
    ''' Bit flags let a collection's member kinds be OR-ed together; only the three single values
    ''' reach the Multi branch in Geometry2WKT.
    ''' </summary>
    <Flags()> _
    Friend Enum GeometryType
        Point = 1
        LineString = 2
        Polygon = 4
    End Enum


    ''' <summary>
    ''' ORs in a flag for each member's kind; unlisted types add nothing. A RectangleGeometry member
    ''' counts as a polygon here, though SimpleGeometry2WKT throws for it.
    ''' </summary>
    Friend Function GetGeometryCollectionType(ByVal GeometryCollObject As GeometryCollection) As GeometryType
        Dim gt As GeometryType, i As Integer
        For i = 1 To GeometryCollObject.Count
            Select Case GeometryCollObject.Item(i).Type
                Case "PointGeometry", "OrientedPointGeometry", "TextPointGeometry"
                    gt = gt Or GeometryType.Point
                Case "LineGeometry", "ArcGeometry", "PolylineGeometry", "CompositePolylineGeometry"
                    gt = gt Or GeometryType.LineString
                Case "RectangleGeometry", "PolygonGeometry", "CompositePolygonGeometry", "BoundaryGeometry"
                    gt = gt Or GeometryType.Polygon
            End Select
        Next
        Return gt
    End Function

    ''' <summary>
    ''' Points become OrientedPointGeometry, linestrings PolylineGeometry, single rings
    ''' PolygonGeometry, and rings with holes BoundaryGeometry. Every Multi or collection type
    ''' becomes a GeometryCollection. The Z and M suffixes only widen the accepted keywords; the
    ''' number of values per vertex alone decides whether Z is set.
    ''' </summary>
    Public Function WKT2Geometry(ByVal WKTString As String) As Object
        Try
            Dim WKTData As String = "", WKTtype As Object = GetWKTTypeAndCleanWKTData(WKTString, WKTData), _
                        newGMPoint As OrientedPointGeometry, newGMLineString As PolylineGeometry, _
                        arrPts() As String, i As Integer, newGMBoundary As BoundaryGeometry, _
                        arrHoles() As String, newGMPolygon As PolygonGeometry, newGMMultiPoint As GeometryCollection, _
                        arrGeom() As String, newGMMultiLinestring As GeometryCollection, newGMMultiPolygon As GeometryCollection, _
                        newGMCompositeGeometry As GeometryCollection

            ' A keyword not listed here, including one with no space before Z or M, leaves the
            ' Select and returns Nothing.
            Select Case WKTtype
                Case "POINT", "POINT Z", "POINT M", "POINT ZM"
                    newGMPoint = CType(CreateObject("GeoMedia.OrientedPointGeometry"), OrientedPointGeometry)
                    newGMPoint.Origin = PointGeometryFromWKTCoords(Split(WKTData, " "))
                    Return newGMPoint

                Case "LINESTRING", "LINESTRING Z", "LINESTRING M", "LINESTRING ZM"
                    newGMLineString = CType(CreateObject("GeoMedia.PolylineGeometry"), PolylineGeometry)
                    arrPts = Split(WKTData, ",")
                    For i = 0 To arrPts.Length - 1
                        newGMLineString.Points.Add( _
                                PointGeometryFromWKTCoords(Split(arrPts(i), " ")))
                    Next
                    Return newGMLineString

                Case "POLYGON", "POLYGON Z", "POLYGON M", "POLYGON ZM", _
                        "TRIANGLE", "TRIANGLE Z", "TRIANGLE M", "TRIANGLE ZM"
                    ' A "|" from the cleanup means more than one ring: the first is the exterior
                    ' and the rest are holes.
                    If InStr(WKTData, "|") > 0 Then
                        'represents a GM polygon with holes
                        newGMBoundary = CType(CreateObject("GeoMedia.BoundaryGeometry"), BoundaryGeometry)
                        arrHoles = Split(WKTData, "|")
                        ' Each ring is rewrapped as a one-ring polygon, e.g. "POLYGON ((0 0,1 0,1
                        ' 1,0 0))", so the recursive call takes the Else branch and returns a
                        ' PolygonGeometry.
                        newGMBoundary.Exterior = WKT2Geometry("POLYGON (" & arrHoles(0) & ")")
                        For i = 1 To arrHoles.Length - 1
                            newGMBoundary.Holes.Add(WKT2Geometry("POLYGON (" & arrHoles(i) & ")"))
                        Next
                        Return newGMBoundary

                    Else
                        ' Strips the ring's own parentheses: "(0 0,1 0,1 1)" becomes "0 0,1 0,1
                        ' 1".
                        WKTData = Mid(WKTData, 2, WKTData.Length - 2).Trim
                        newGMPolygon = CType(CreateObject("GeoMedia.PolygonGeometry"), PolygonGeometry)
                        arrPts = Split(WKTData, ",")
                        For i = 0 To arrPts.Length - 1
                            newGMPolygon.Points.Add( _
                                    PointGeometryFromWKTCoords(Split(arrPts(i), " ")))
                        Next
                        Return newGMPolygon
                    End If

                Case "MULTIPOINT", "MULTIPOINT Z", "MULTIPOINT M", "MULTIPOINT ZM"
                    newGMMultiPoint = CType(CreateObject("GeoMedia.GeometryCollection"), GeometryCollection)
                    ' Both WKT forms are read. "((1 2),(3 4))" was marked as "(1 2)|(3 4)", while
                    ' "(1 2, 3 4)" holds only commas after cleanup; each part is reparsed as a
                    ' POINT.
                    If InStr(WKTData, "|") > 0 Then
                        '"(x), (y)" format was used
                        arrGeom = Split(WKTData, "|")
                        For i = 0 To arrGeom.Length - 1
                            newGMMultiPoint.Add( _
                                    WKT2Geometry("POINT " & arrGeom(i)))
                        Next
                    Else
                        '"x, y" format was used
                        arrGeom = Split(WKTData, ",")
                        For i = 0 To arrGeom.Length - 1
                            newGMMultiPoint.Add( _
                                    WKT2Geometry("POINT (" & arrGeom(i) & ")"))
                        Next
                    End If
                    Return newGMMultiPoint

                Case "MULTILINESTRING", "MULTILINESTRING Z", "MULTILINESTRING M", "MULTILINESTRING ZM"
                    newGMMultiLinestring = CType(CreateObject("GeoMedia.GeometryCollection"), GeometryCollection)
                    ' Data such as "(0 0,1 1)|(2 2,3 3)" splits into parenthesised parts, each
                    ' reparsed as a LINESTRING.
                    arrGeom = Split(WKTData, "|")
                    For i = 0 To arrGeom.Length - 1
                        newGMMultiLinestring.Add( _
                                WKT2Geometry("LINESTRING " & arrGeom(i)))
                    Next
                    Return newGMMultiLinestring

                Case "MULTIPOLYGON", "MULTIPOLYGON Z", "MULTIPOLYGON M", "MULTIPOLYGON ZM", _
                        "TIN", "TIN Z", "TIN M", "TIN ZM", "POLYHEDRALSURFACE", "POLYHEDRALSURFACE Z", _
                        "POLYHEDRALSURFACE M", "POLYHEDRALSURFACE ZM"
                    ' Polygons are separated by "))|((" while rings inside one polygon keep ")|(",
                    ' so only polygon boundaries become "/". For "((a))|((b)|(c))" the parts are
                    ' "((a))" and "((b)|(c))", and the second yields a BoundaryGeometry.
                    WKTData = Replace(WKTData, "))|((", "))/((")
                    newGMMultiPolygon = CType(CreateObject("GeoMedia.GeometryCollection"), GeometryCollection)
                    arrGeom = Split(WKTData, "/")
                    For i = 0 To arrGeom.Length - 1
                        newGMMultiPolygon.Add( _
                                WKT2Geometry("POLYGON " & arrGeom(i) & ""))
                    Next
                    Return newGMMultiPolygon

                Case "GEOMETRYCOLLECTION", "GEOMETRYCOLLECTION Z", "GEOMETRYCOLLECTION M", "GEOMETRYCOLLECTION ZM"
                    Dim j As Integer
                    ' Marks each comma directly followed by a letter, which starts the next
                    ' member's keyword, so commas between coordinates stay intact; "POINT (1
                    ' 2),LINESTRING (0 0,1 1)" splits into two complete WKT strings.
                    For j = 1 To WKTData.Length - 2
                        If Mid(WKTData, j, 2) Like ",[A-Z]" Then
                            Mid(WKTData, j, 1) = "\"

                        End If
                    Next
                    newGMCompositeGeometry = CType(CreateObject("GeoMedia.GeometryCollection"), GeometryCollection)
                    arrGeom = Split(WKTData, "\")
                    For i = 0 To arrGeom.Length - 1
                        newGMCompositeGeometry.Add( _
                              WKT2Geometry(arrGeom(i)))
                    Next
                    Return newGMCompositeGeometry


            End Select
        Catch ex As Exception
            ' Any failure while parsing, such as a missing "(" or an unreadable number, is
            ' reported with the same syntax message, and the original exception is not kept.
            Throw New Exception(My.Resources.GM2WKT2GM.errmsgNonvalidWKTSyntax)
        End Try
        ' Reached only when the keyword matched no case.
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the upper-cased keyword before the first "(". Through outWKTData it also returns the
    ''' text between that bracket and the final character, which is taken as the closing one: "Point
    ''' Z (1 2 3)" gives "POINT Z" and "1 2 3".
    ''' </summary>
    Private Function GetWKTTypeAndCleanWKTData(ByVal WKTString As String, _
            ByRef outWKTData As String) As Object
        WKTString = WKTString.Trim.ToUpper
        Dim parenPos As Integer = InStr(WKTString, "("), WKTtype As String
        ' Without any "(" parenPos is 0 and Left receives -1, which raises an error that
        ' WKT2Geometry turns into its syntax message.
        WKTtype = Left(WKTString, parenPos - 1).Trim
        outWKTData = Mid(WKTString, parenPos + 1, WKTString.Length - parenPos - 1).Trim
        ' Repeats until no space beside a comma, no tab and no CRLF remains, since one Replace
        ' pass over "a  , b" still leaves " ,".
        While Not ((InStr(outWKTData, " ,") = 0) And (InStr(outWKTData, ", ") = 0) And _
                (InStr(outWKTData, vbTab) = 0) And (InStr(outWKTData, vbCrLf) = 0))
            outWKTData = Replace(outWKTData, " ,", ",")
            outWKTData = Replace(outWKTData, ", ", ",")
            outWKTData = Replace(outWKTData, vbTab, "")
            outWKTData = Replace(outWKTData, vbCrLf, "")
        End While

        ' Marks boundaries between sibling parenthesised parts with "|" so callers can split rings
        ' and members without splitting coordinate lists.
        outWKTData = Replace(outWKTData, "),(", ")|(")
        Return WKTtype
    End Function

    ''' <summary>
    ''' Expects at least X and Y, with a dot as the decimal separator. Coordinates are split on
    ''' single spaces, so a doubled space yields an empty item that cannot be converted.
    ''' </summary>
    Private Function PointGeometryFromWKTCoords(ByVal PointCoords() As String) As point
        Dim newGMPoint As point = CType(CreateObject("GeoMedia.Point"), point)
        newGMPoint.X = Double.Parse(PointCoords(0), NumberStyles.Float, CultureInfo.InvariantCulture)
        newGMPoint.Y = Double.Parse(PointCoords(1), NumberStyles.Float, CultureInfo.InvariantCulture)
        ' A third value is stored as Z whatever the keyword, so "POINT M (1 2 5)" gets Z = 5;
        ' further values are ignored.
        If PointCoords.Length > 2 Then
            newGMPoint.Z = Double.Parse(PointCoords(2), NumberStyles.Float, CultureInfo.InvariantCulture)
        End If
        Return newGMPoint
    End Function

End Module
