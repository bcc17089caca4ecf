' Builds the highlight styles for previewing geometries on this form and redraws the preview when
' a color, a tree selection or a visibility checkbox changes. DefinePreviewStyles loads a compound
' style and a text style from the GeoMedia style service and recolors them with the saved
' select-object color. It then derives clipboard variants and main-geometry variants with narrower
' lines and smaller points. Both color buttons store the chosen color in My.Settings, rebuild
' every style, save the settings and call ShowPreview. The structures and the enum supply geometry
' type names, selection object names, property names and subtype codes.
Imports Intergraph.GeoMedia
Imports Intergraph.GeoMedia.PView
Imports Intergraph.GeoMedia.PClient

Partial Friend Class frmGeometryEditor
    Inherits System.Windows.Forms.Form

    ' Form has been divided in partial classes for easier reading, by the way :-)
    ' This class is concerned with previewing the geometries.

    Private Structure gmgtGeometryType
        ''' <summary>
        ''' The structure has only constants and no instance data, so it serves as a named group of
        ''' geometry type strings.
        ''' </summary>
        Const ArcGeometry As String = "ArcGeometry"
        Const BoundaryGeometry As String = "BoundaryGeometry"
        Const CompositePolygonGeometry As String = "CompositePolygonGeometry"
        Const CompositePolylineGeometry As String = "CompositePolylineGeometry"
        Const GeometryCollection As String = "GeometryCollection"
        Const LineGeometry As String = "LineGeometry"
        Const OrientedPointGeometry As String = "OrientedPointGeometry"
        Const Point As String = "Point"
        Const PointGeometry As String = "PointGeometry"
        Const PolygonGeometry As String = "PolygonGeometry"
        Const PolylineGeometry As String = "PolylineGeometry"
        Const RasterGeometry As String = "RasterGeometry"
        Const RectangleGeometry As String = "RectangleGeometry"
        Const TextPointGeometry As String = "TextPointGeometry"
        Const Vector As String = "Vector"
    End Structure

    Private Structure gmsotSelectobjectType
        Const GeometryObject As String = "GeometryObject"
        Const RecordObject As String = "RecordObject"
        Const RecordsetObject As String = "RecordsetObject"
    End Structure

    Private Structure gmgeomPropertyName
        Const Alignment As String = "Alignment"
        ''' <summary>
        ''' Some values differ from their constant names, such as "Column 0" with a space, and
        ''' Endpoint and Startpoint mapping to "End" and "Start".
        ''' </summary>
        Const Column0 As String = "Column 0"
        Const Column1 As String = "Column 1"
        Const Column2 As String = "Column 2"
        Const DisplayMatrix As String = "DisplayMatrix"
        Const Endpoint As String = "End"
        Const FileName As String = "FileName"
        Const GreaterThanPi As String = "GreaterThanPi"
        Const Height As String = "Height"
        Const Holes As String = "Holes"
        Const I As String = "I"
        Const Item As String = "Item"
        Const J As String = "J"
        Const K As String = "K"
        Const Normal As String = "Normal"
        Const Orientation As String = "Orientation"
        Const Origin As String = "Origin"
        Const Points As String = "Points"
        Const Radius As String = "Radius"
        Const Rotation As String = "Rotation"
        Const Row0 As String = "Row 0"
        Const Row1 As String = "Row 1"
        Const Row2 As String = "Row 2"
        Const Startpoint As String = "Start"
        Const Text As String = "Text"
        Const Translation As String = "Translation"
        Const Width As String = "Width"
        Const X As String = "X"
        Const Y As String = "Y"
        Const Z As String = "Z"
    End Structure


    Private Enum gmgstGeometrySubtype
        ''' <summary>
        ''' The value -1 lies outside the codes shown beside the other members, so it can mark a
        ''' subtype that matches none of them; 6 to 9 are unused and Point is 10.
        ''' </summary>
        unknown = -1
        Line = 1 'gmgstGeometrySubtypeConstants.gmgstLine
        Area = 2 'gmgstGeometrySubtypeConstants.gmgstArea
        Compound = 3 'gmgstGeometrySubtypeConstants.gmgstCompound
        Coverage = 4 'gmgstGeometrySubtypeConstants.gmgstCoverage
        Text = 5 'gmgstGeometrySubtypeConstants.gmgstText
        Point = 10 'gmgstGeometrySubtypeConstants.gmgstPoint
    End Enum


    Private Sub DefinePreviewStyles()
        ' odd, but apparently necessary.
        Dim objStyleService As StyleService
        ' The two GetStyle calls below fill stydefCompoundStyle and stydefTextStyle with the named
        ' styles, which replaces anything left from an earlier call.
        objStyleService = objGeoApp.CreateService("GeoMedia.StyleService")
        objStyleService.GetStyle("Compound Style", stydefCompoundStyle)
        objStyleService.GetStyle("Text Style", stydefTextStyle)
        ' The service is released and pending finalizers are run so no COM wrapper for it stays
        ' alive, while the loaded style definitions stay in the form fields.
        If System.Runtime.InteropServices.Marshal.IsComObject(objStyleService) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objStyleService)
        objStyleService = Nothing
        GC.Collect()
        GC.WaitForPendingFinalizers()

        ' change color of outer geometry (first compound style)
        With stydefCompoundStyle.StyleDefinitions(0).StyleDefinitions(0).StyleDefinitions(0).StyleDefinitions(0).StyleProperties
            ' The path 0/0/0/0 reaches the outer line definition; with UnitType set to points, the
            ' width of 7 is measured in points.
            .Item("Color").Value = My.Settings.PreviewColorSelectObject
            .Item("Width").Value = 7
            .Item("UnitType").Value = StyleUnitTypeConstants.gmsutPoint
        End With
        ' change color of inner geometry for compound geometry (if inner geom is also compound)
        stydefCompoundStyle.StyleDefinitions(0).StyleDefinitions(0). _
            StyleDefinitions.Remove(1)
        ' GetStyle reloads the style on every call, so the Remove(1) above always acts on freshly
        ' loaded definitions. Repeated calls from the color buttons therefore do not strip further
        ' entries.
        With stydefCompoundStyle.StyleDefinitions(1).StyleDefinitions(0).StyleProperties
            .Item("Color").Value = My.Settings.PreviewColorSelectObject
            .Item("Width").Value = 7
            .Item("UnitType").Value = StyleUnitTypeConstants.gmsutPoint
        End With
        ' change color of points
        With stydefCompoundStyle.StyleDefinitions(2).StyleDefinitions(0).StyleProperties
            ' The point symbol is recolored through OverrideColor rather than Color, and its size
            ' of 10 is in points.
            .Item("OverrideColor").Value = My.Settings.PreviewColorSelectObject
            .Item("Size").Value = 10
            .Item("UnitType").Value = StyleUnitTypeConstants.gmsutPoint
        End With
        ' change color of text
        With stydefTextStyle.StyleProperties
            .Item("Color").Value = My.Settings.PreviewColorSelectObject
            .Item("UnitType").Value = StyleUnitTypeConstants.gmsutPoint
            .Item("FontBold").Value = True
            .Item("FontSize").Value = 500
        End With
        ' copy style for clipboard
        stydefCompoundStyleClipboard = stydefCompoundStyle.Copy
        stydefTextStyleClipboard = stydefTextStyle.Copy
        With stydefCompoundStyleClipboard.StyleDefinitions(0).StyleDefinitions(0). _
            StyleDefinitions(0).StyleDefinitions(0).StyleProperties
            .Item("Color").Value = My.Settings.PreviewColorClipboard
            .Item("Width").Value = 5
        End With
        With stydefCompoundStyleClipboard.StyleDefinitions(1).StyleDefinitions(0).StyleProperties
            .Item("Color").Value = My.Settings.PreviewColorClipboard
            .Item("Width").Value = 5
        End With
        ' change color of points
        With stydefCompoundStyleClipboard.StyleDefinitions(2).StyleDefinitions(0).StyleProperties
            .Item("OverrideColor").Value = My.Settings.PreviewColorClipboard
            .Item("Size").Value = 8
        End With
        ' change color of text
        With stydefTextStyleClipboard.StyleProperties
            .Item("Color").Value = My.Settings.PreviewColorClipboard
            .Item("FontBold").Value = False
        End With

        ' set dedicate style part of main geometry as compound style and increase width
        stydefCompoundStyleMainGeometry = stydefCompoundStyle.Copy()
        stydefCompoundStyleClipboardMainGeometry = stydefCompoundStyleClipboard.Copy()
        With stydefCompoundStyleMainGeometry.StyleDefinitions(0).StyleDefinitions(0). _
            StyleDefinitions(0).StyleDefinitions(0).StyleProperties
            .Item("Width").Value = 3
        End With
        With stydefCompoundStyleClipboardMainGeometry.StyleDefinitions(0).StyleDefinitions(0). _
            StyleDefinitions(0).StyleDefinitions(0).StyleProperties
            .Item("Width").Value = 2
        End With
        With stydefCompoundStyleMainGeometry.StyleDefinitions(1).StyleDefinitions(0).StyleProperties
            .Item("Width").Value = 3
        End With
        With stydefCompoundStyleClipboardMainGeometry.StyleDefinitions(1).StyleDefinitions(0).StyleProperties
            .Item("Width").Value = 2
        End With
        ' change size of points
        With stydefCompoundStyleMainGeometry.StyleDefinitions(2).StyleDefinitions(0).StyleProperties
            .Item("Size").Value = 6
        End With
        With stydefCompoundStyleClipboardMainGeometry.StyleDefinitions(2).StyleDefinitions(0).StyleProperties
            .Item("Size").Value = 5
            ' Only the clipboard main-geometry point style gets translucency; the other three
            ' compound styles keep the loaded value.
            .Item("Translucency").Value = 75
        End With
    End Sub

    ''' <summary>
    ''' The color is written to My.Settings before DefinePreviewStyles because that method reads the
    ''' colors from settings. ShowPreview runs last so the redraw uses the rebuilt styles, and
    ''' cancelling the dialog leaves settings and styles unchanged.
    ''' </summary>
    Private Sub btnPreviewColorSelectObject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreviewColorSelectObject.Click
        ColorDialogPreview.Color = My.Settings.PreviewColorSelectObject
        If ColorDialogPreview.ShowDialog() = Windows.Forms.DialogResult.OK Then
            My.Settings.PreviewColorSelectObject = ColorDialogPreview.Color
            DefinePreviewStyles()
            My.Settings.Save()
            ShowPreview()
        End If
    End Sub

    ''' <summary>
    ''' The order is the same as for the select-object color. Changing one color rebuilds all
    ''' styles, including those that use the other color.
    ''' </summary>
    Private Sub btnPreviewColorClipboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreviewColorClipboard.Click
        ColorDialogPreview.Color = My.Settings.PreviewColorClipboard
        If ColorDialogPreview.ShowDialog() = Windows.Forms.DialogResult.OK Then
            My.Settings.PreviewColorClipboard = ColorDialogPreview.Color
            DefinePreviewStyles()
            My.Settings.Save()
            ShowPreview()
        End If
    End Sub

    ''' <summary>
    ''' One handler serves both trees, and the button states are updated before the preview is
    ''' redrawn for the new selection.
    ''' </summary>
    Private Sub tvGeometryClipboard_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) _
    Handles tvGeometryClipboard.AfterSelect, tvSelectedGeometry.AfterSelect
        SetButtonEnableStatus()
        ShowPreview()
    End Sub
    Private Sub chkShowSelectedGeometry_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles chkShowSelectedGeometry.CheckedChanged, chkShowClipboardGeometry.CheckedChanged
        ' The preview refreshes only when the selected-geometry tree has nodes. With that tree
        ' empty, toggling either checkbox, including the clipboard one, redraws nothing.
        If tvSelectedGeometry.Nodes.Count > 0 Then ShowPreview()
    End Sub

End Class
