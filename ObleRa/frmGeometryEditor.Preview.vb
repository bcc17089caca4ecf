Imports System.Windows.Forms
Imports Intergraph.GeoMedia

Partial Friend Class frmGeometryEditor
    Inherits System.Windows.Forms.Form

#Region "Geometry Preview"
    Private Sub ShowPreview()

        If objGeoApp.ActiveWindow.Type = "MapWindow" Then
            If IsNothing(objPreviewService) Then
                ' The service is created once and rebuilt only after the else branch below has
                ' released it; each call binds it to the map view that is active now.
                objPreviewService = objGeoApp.CreateService("GeoMedia.GeometryDigitizeService")
                objPreviewService.MapView = objGeoApp.ActiveWindow.MapView
            Else
                If Not IsNothing(objPreviewService.MapView) Then
                    objPreviewService.RemoveAllGeometries()
                End If
                objPreviewService.MapView = objGeoApp.ActiveWindow.MapView
            End If
            ' Every call redraws from scratch, so any earlier preview is cleared before anything
            ' is appended.
            objPreviewService.RemoveAllGeometries()

            'Check checkbox and show corresponding geometry
            If chkShowSelectedGeometry.Checked = True Then
                Dim objPreviewGeometry As Object
                objPreviewGeometry = GetSelectGeometryForPreview()
                'If Geometry Exists then preview it 
                If Not IsNothing(objPreviewGeometry) Then
                    ' The selected part is drawn first and the whole root geometry after it, in
                    ' the separate main-geometry style.
                    DisplayGeometryPreview(objPreviewGeometry, stydefCompoundStyle, stydefTextStyle, stydefCompoundStyleClipboard, "2 Hauptgeometrie (3pt)")
                End If

                'Exclude RasterGeometry from preview
                If tvSelectedGeometry.Nodes.Count > 0 AndAlso Not IsNothing(tvSelectedGeometry.Nodes(0).Tag) Then
                    ' The root node tag holds the complete selected geometry; raster geometries
                    ' are never previewed.
                    If tvSelectedGeometry.Nodes(0).Text <> "RasterGeometry" Then
                        DisplayGeometryPreview(tvSelectedGeometry.Nodes(0).Tag, stydefCompoundStyleMainGeometry, stydefTextStyle, stydefCompoundStyleClipboard, "1 Knoten Hauptgeometrie (7pt)")
                    End If
                End If
            End If

            If chkShowClipboardGeometry.Checked = True Then
                If Not IsNothing(tvGeometryClipboard.SelectedNode) Then
                    'show only enabled nodes
                    If tvGeometryClipboard.SelectedNode.ForeColor = Color.Black Then
                        Dim objPreviewGeometry As Object
                        objPreviewGeometry = GetClipboartGeometryForPreview()
                        'If Geometry Exists then preview it 
                        If Not IsNothing(objPreviewGeometry) Then
                            ' The styles are swapped against the selected-geometry call, so a text
                            ' anchor here uses the selected compound style and the reverse.
                            DisplayGeometryPreview(objPreviewGeometry, stydefCompoundStyleClipboard, stydefTextStyleClipboard, stydefCompoundStyle, "4 Hauptgeometrie Clipboard (2pt)")
                        End If

                        If Not IsNothing(tnClipboardNode) Then
                            If Not IsNothing(tnClipboardNode.Tag) Then
                                DisplayGeometryPreview(tnClipboardNode.Tag, stydefCompoundStyleClipboardMainGeometry, stydefTextStyleClipboard, stydefCompoundStyle, "3 Knoten Clipboard (5pt)")
                            End If
                        End If
                    End If
                End If
            End If
        Else
            ' No map window is active: previews are removed and the service released, so the next
            ' map window gets a new service bound to its own map view.
            If Not IsNothing(objPreviewService) Then
                objPreviewService.RemoveAllGeometries()
                objPreviewService.MapView = Nothing
                objPreviewService = Nothing
            End If
        End If
    End Sub

    Private Function GetSelectGeometryForPreview() As Object
        'Exclude RasterGeometry from preview
        If IsNothing(tvSelectedGeometry.SelectedNode) OrElse tvSelectedGeometry.Nodes(0).Text = "RasterGeometry" OrElse tvSelectedGeometry.Nodes(0).Text = cNoGeometryLabel Then

            'No geometry to preview
            Return Nothing
        Else
            'Point node klicked
            If IsNothing(tvSelectedGeometry.SelectedNode.Tag) Then
                'parent node klicked
                If IsNothing(tvSelectedGeometry.SelectedNode.Parent.Tag) Then
                    'Linien geo
                    If Not TypeOf (tvSelectedGeometry.SelectedNode.Parent.Parent.Tag) Is PBasic.Vector Then
                        ' A node without a tag whose parent also has no tag stands for a part of
                        ' the geometry held two levels up.
                        Return tvSelectedGeometry.SelectedNode.Parent.Parent.Tag
                    Else
                        'vectors doesn't have to be previewed
                        Return Nothing
                    End If
                    'via this else condition the preview gets generated for all mainnodes and only one node of the geometry
                Else
                    If Not TypeOf (tvSelectedGeometry.SelectedNode.Parent.Tag) Is PBasic.Vector Then
                        Return tvSelectedGeometry.SelectedNode.Parent.Tag
                    Else
                        'vectors doesn't have to be previewed
                        Return Nothing
                    End If
                End If
            Else
                'child node klicked
                If Not TypeOf (tvSelectedGeometry.SelectedNode.Tag) Is PBasic.Vector Then
                    If TypeOf (tvSelectedGeometry.SelectedNode.Tag) Is PBasic.Points Then
                        ' A selected point collection is replaced by its owner, so the whole
                        ' geometry is shown rather than just its vertices.
                        Return tvSelectedGeometry.SelectedNode.Parent.Tag
                    Else
                        Return tvSelectedGeometry.SelectedNode.Tag
                    End If
                Else
                    'vectors doesn't have to be previewed
                    Return Nothing
                End If

            End If
        End If
    End Function

    Private Function GetClipboartGeometryForPreview() As Object
        ' The caller has already checked that SelectedNode is set. A root node without a tag has
        ' nothing to preview.
        If IsNothing(tvGeometryClipboard.SelectedNode.Tag) And IsNothing(tvGeometryClipboard.SelectedNode.Parent) Then

            'No geometry to preview
            Return Nothing
        Else
            'Point node klicked
            If IsNothing(tvGeometryClipboard.SelectedNode.Tag) Then
                'parent node klicked
                If IsNothing(tvGeometryClipboard.SelectedNode.Parent.Tag) Then
                    'Linien geo
                    If Not TypeOf (tvGeometryClipboard.SelectedNode.Parent.Parent.Tag) Is PBasic.Vector Then
                        Return tvGeometryClipboard.SelectedNode.Parent.Parent.Tag
                    Else
                        'vectors doesn't have to be previewed
                        Return Nothing
                    End If
                    'via this else condition the preview gets generated for all mainnodes and only one node of the geometry
                Else
                    If Not TypeOf (tvGeometryClipboard.SelectedNode.Parent.Tag) Is PBasic.Vector Then
                        Return tvGeometryClipboard.SelectedNode.Parent.Tag
                    Else
                        'vectors doesn't have to be previewed
                        Return Nothing
                    End If
                End If
            Else
                'child node klicked
                If Not TypeOf (tvGeometryClipboard.SelectedNode.Tag) Is PBasic.Vector Then
                    Return tvGeometryClipboard.SelectedNode.Tag
                Else
                    'vectors doesn't have to be previewed
                    Return Nothing
                End If

            End If
        End If
    End Function

    ''' <summary>
    ''' TextPointStyle is used only for the anchor point of text geometries; callers pass the other
    ''' preview's compound style here.
    ''' </summary>
    Private Sub DisplayGeometryPreview(ByVal DisplayedGeometry As Object, ByVal CompoundStyle As Object, ByVal TextStyle As Object, ByVal TextPointStyle As Object, ByVal DebugInfo As String)
        'do not display vectors
        If TypeOf (DisplayedGeometry) Is PBasic.Vector Then
            Exit Sub
        End If

        'Appending a Point geometry to the GeometryService
        If TypeOf (DisplayedGeometry) Is PBasic.point Then
            Dim objPointGeo As PBasic.PointGeometry
            objPointGeo = objGeoApp.CreateService("GeoMedia.PointGeometry")
            objPointGeo.Origin = DisplayedGeometry
            objPreviewService.AppendGeometry(objPointGeo, CompoundStyle, , False)

            'Appending a Linear geometry to the GeometryService (Point from Polyline will be created here)
        ElseIf TypeOf (DisplayedGeometry) Is PBasic.Points Then
            Dim lngCnt As Integer
            Dim objPolylineGeo As PBasic.PolylineGeometry
            objPolylineGeo = objGeoApp.CreateService("GeoMedia.PolylineGeometry")
            ' The collection is indexed from 1. An empty collection gives an empty polyline.
            For lngCnt = 1 To DisplayedGeometry.Count
                objPolylineGeo.Points.Add(DisplayedGeometry.Item(lngCnt))
            Next
            ' The rebuilt polyline goes through this method again and lands in the final branch.
            DisplayGeometryPreview(objPolylineGeo, CompoundStyle, TextStyle, TextPointStyle, DebugInfo)

            'Appending a TextPoint geometry to the GeometryService
        ElseIf DisplayedGeometry.Type = "TextPointGeometry" Then
            ' The text is drawn in the text style and its origin separately as a point, so the
            ' anchor stays visible.
            objPreviewService.AppendGeometry(DisplayedGeometry, TextStyle, , False)
            Dim objPointGeo As PBasic.PointGeometry
            objPointGeo = objGeoApp.CreateService("GeoMedia.PointGeometry")
            objPointGeo.Origin = DisplayedGeometry.Origin
            objPreviewService.AppendGeometry(objPointGeo, TextPointStyle, , False)

            'Appending a Point or OrientedPoint geometry to the GeometryService
        ElseIf DisplayedGeometry.Type = "PointGeometry" Or DisplayedGeometry.Type = "OrientedPointGeometry" Then
            objPreviewService.AppendGeometry(DisplayedGeometry, CompoundStyle, , False)

            'Appending a Area geometry to the GeometryService
        ElseIf DisplayedGeometry.Type = "BoundaryGeometry" Then
            Dim objLastStepGeometryCollection As Object
            objLastStepGeometryCollection = objGeoApp.CreateService("GeoMedia.GeometryCollection")

            ' Exterior and holes are collected into one geometry so they are appended and styled
            ' together. Holes are indexed from 1, and with no holes the loop is skipped.
            objLastStepGeometryCollection.Add(DisplayedGeometry.Exterior)
            'Hole exterior Linie hinzufügen
            For lngHoleCnt As Integer = 1 To DisplayedGeometry.Holes.Count
                objLastStepGeometryCollection.Add(DisplayedGeometry.Holes(lngHoleCnt))
            Next

            objLastStepGeometryCollection.Add(objGeoApp.CreateService("GeoMedia.PolylineGeometry"))

            objPreviewService.AppendGeometry(objLastStepGeometryCollection, CompoundStyle, , False)

            'Appending any other geometries to the GeometryService
        Else
            Dim objLastStepGeometryCollection As Object
            objLastStepGeometryCollection = objGeoApp.CreateService("GeoMedia.GeometryCollection")
            objLastStepGeometryCollection.Add(DisplayedGeometry)
            objLastStepGeometryCollection.Add(objGeoApp.CreateService("GeoMedia.PolylineGeometry"))
            objPreviewService.AppendGeometry(objLastStepGeometryCollection, CompoundStyle, , False)
        End If
    End Sub

#End Region

End Class
