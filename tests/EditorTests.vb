''' <summary>
''' The editor window's jobs, driven through the start class, the buttons and the trees.
''' </summary>
Public Class EditorTests

    ''' <summary>
    ''' A closed ring, in which the fourth position repeats the first.
    ''' </summary>
    Private Const Triangle As String = "POLYGON ((0 0, 10 0, 10 10, 0 0))"

    <Fact>
    Public Sub OpensTheEditorOnTheFeaturesGeometry()
        Dim Host As New Host(Triangle)
        ' Console output is captured only while the editor opens, because each previewed geometry
        ' writes a line there.
        Dim Output = Console.Out, Drawn As New IO.StringWriter
        Console.SetOut(Drawn)
        Dim Editor = Host.Open()
        Console.SetOut(Output)
        Assert.True(Editor.Visible)
        ' The first preview already has the selected object's colour.
        Assert.StartsWith("Preview: GeometryCollection " & Global.ObleRa.My.MySettings.Default.PreviewColorSelectObject.Name & Environment.NewLine, Drawn.ToString())
        Dim Points = Editor.tvSelectedGeometry.Nodes(0).Nodes(0)
        Assert.Equal({"PolygonGeometry", "Points"}, {Points.Parent.Text, Points.Text})
        ' The first and last positions of the closed ring are marked readonly, so only the inner
        ' points can be edited.
        Assert.Equal({"Item(1) (readonly)", "Item(2)", "Item(3)", "Item(4) (readonly)"}, Points.Nodes.Cast(Of TreeNode).Select(Function(Node) Node.Text))
        ' Each point row has an X node and a Y node, each with one child that shows the value,
        ' here without decimals.
        Assert.Equal({"X", "10", "Y", "10"}, {Points.Nodes(2).Nodes(0).Text, Points.Nodes(2).Nodes(0).Nodes(0).Text, Points.Nodes(2).Nodes(1).Text, Points.Nodes(2).Nodes(1).Nodes(0).Text})
        Assert.Equal("Geometry", Editor.lblGeometryFieldname.Text)
    End Sub

    <Fact>
    Public Sub TheManualThatPicManualOpensStandsBesideTheAddIn()
        ' The add-in's folder is the one its assembly was loaded from.
        Dim Folder = IO.Path.GetDirectoryName(GetType(GeometryEditorExtension).Assembly.Location)
        Assert.True(IO.File.Exists(IO.Path.Combine(Folder, Global.ObleRa.My.Resources.frmGeometryEditorStrings.strManualFilenname)))
    End Sub

    <Fact>
    Public Sub ARecordsetWithoutAGeometryFieldShowsNothing()
        Dim Host As New Host(Triangle)
        ' A field type other than 32 or 33 is not a geometry field, so the recordset now has none.
        Host.Field.Type = 4
        ' A RecordObject item passes the recordset itself; the message that appears is answered
        ' with OK, and the editor never becomes visible.
        Dim Titles = Host.Pressing("OK", Sub() Host.Open(New SelectSetItem With {.Type = "RecordObject", .Recordset = Host.Features}))
        Assert.Equal({"No geometry field"}, Titles)
        Assert.False(Host.Editor.Visible)
    End Sub

    <Fact>
    Public Sub AReadOnlyFieldRefusesEdits()
        Dim Host As New Host("LINESTRING (0 0, 5 5)")
        ' A field that can't be updated makes the label, Save, every point and the edit buttons
        ' read-only.
        Host.Field.DataUpdatable = False
        Dim Editor = Host.Open()
        Assert.Equal("Geometry (readonly)", Editor.lblGeometryFieldname.Text)
        Assert.False(Editor.btnSave.Enabled)
        Dim Point = Host.SelectNode(0, 1)
        Assert.Equal("Item(2) (readonly)", Point.Text)
        ' The path leads to the X value of the second point, and the edit is refused.
        Assert.False(Host.EditLabel(Editor.tvSelectedGeometry, Point.Nodes(0).Nodes(0), "7"))
        ' Or on these Booleans is True if any button is on, so all three must be off.
        Assert.False(Editor.btnDelete.Enabled Or Editor.btnPointUp.Enabled Or Editor.btnReverse.Enabled)
    End Sub

    <Fact>
    Public Sub AnEditedValueReachesTheGeometryAndSaveStoresIt()
        Dim Host As New Host(Triangle)
        Dim Editor = Host.Open()
        ' The path goes Points, second point, Y, value, which is the Y of (10 0).
        Dim Value = Host.SelectNode(0, 1, 1, 0)
        Assert.True(Host.EditLabel(Editor.tvSelectedGeometry, Value, "2.5"))
        ' EditedWKT reads the geometry in the editor and StoredWKT reads the field, so the edit
        ' shows at once but reaches the field only on Save.
        Assert.Equal("Polygon ((0.0 0.0, 10.0 2.5, 10.0 10.0, 0.0 0.0))", Host.EditedWKT())
        ' Saving opens no dialog and closes the editor.
        Assert.Empty(Host.Pressing("OK", Sub() Editor.btnSave.PerformClick()))
        Assert.False(Editor.Visible)
        Assert.Equal("Polygon ((0.0 0.0, 10.0 2.5, 10.0 10.0, 0.0 0.0))", Host.StoredWKT())
    End Sub

    <Fact>
    Public Sub CancelLeavesTheFieldAsItWas()
        Dim Host As New Host(Triangle)
        Dim Editor = Host.Open()
        Host.EditLabel(Editor.tvSelectedGeometry, Host.SelectNode(0, 1, 1, 0), "2.5")
        Editor.btnCancel.PerformClick()
        Assert.False(Editor.Visible)
        ' After Cancel, the field still holds the Y of 0, not 2.5.
        Assert.Equal("Polygon ((0.0 0.0, 10.0 0.0, 10.0 10.0, 0.0 0.0))", Host.StoredWKT())
    End Sub

    <Fact>
    Public Sub ValueEditsAreRefusedForNonNumbersAndReadOnlyPoints()
        Dim Host As New Host(Triangle)
        Dim Editor = Host.Open()
        ' The X of the second point refuses a word and shows an Invalid input dialog.
        Dim Titles = Host.Pressing("OK", Sub() Assert.False(Host.EditLabel(Editor.tvSelectedGeometry, Host.SelectNode(0, 1, 0, 0), "east")))
        Assert.Equal({"Invalid input"}, Titles)
        ' The first point is readonly, so even a number is refused there.
        Assert.False(Host.EditLabel(Editor.tvSelectedGeometry, Host.SelectNode(0, 0, 0, 0), "3"))
        ' Neither refused edit changed the geometry.
        Assert.Equal("Polygon ((0.0 0.0, 10.0 0.0, 10.0 10.0, 0.0 0.0))", Host.EditedWKT())
        ' A text property takes any text.
        Dim Text As New TextPointGeometry With {.Text = "A"}
        Host = New Host(Text)
        Editor = Host.Open()
        ' A text point shows its origin, text, rotation in degrees and alignment as children of
        ' the top node.
        Assert.Equal({"Origin", "Text", "Rotation [deg]", "Alignment"}, Editor.tvSelectedGeometry.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(Node) Node.Text))
        ' The path leads to the Text node's value, which takes free text; the change lands in the
        ' geometry held in the top node's Tag.
        Assert.True(Host.EditLabel(Editor.tvSelectedGeometry, Host.SelectNode(1, 0), "north gate"))
        Assert.Equal("north gate", Editor.tvSelectedGeometry.Nodes(0).Tag.Text)
    End Sub

    ''' <summary>Each row of the Points node holds in its Tag, and shows, the point at its place.</summary>
    Private Shared Sub AssertRowsFollowPoints(ByVal PointsNode As TreeNode)
        ' Points count from 1 in the geometry and rows from 0 in the tree, so row Index - 1 must
        ' hold point Index itself, not a copy, and show its X and Y as CStr writes them.
        Assert.Equal(PointsNode.Tag.Count, PointsNode.Nodes.Count)
        For Index As Integer = 1 To PointsNode.Tag.Count
            Dim Row = PointsNode.Nodes(Index - 1)
            Assert.Same(PointsNode.Tag.Item(Index), Row.Tag)
            Assert.Equal(CStr(Row.Tag.X), Row.Nodes(0).Nodes(0).Text)
            Assert.Equal(CStr(Row.Tag.Y), Row.Nodes(1).Nodes(0).Text)
        Next
    End Sub

    <Fact>
    Public Sub CopyAndInsertBeforeAddAPointWhereTheTreeShowsIt()
        Dim Host As New Host("LINESTRING (0 0, 1 1, 2 2)")
        Dim Editor = Host.Open()
        Host.SelectNode(0, 2)
        Editor.btnCopy.PerformClick()
        Dim Entry = Editor.tvGeometryClipboard.Nodes(0)
        Assert.Equal({"Point", "X", "2"}, {Entry.Text, Entry.Nodes(0).Text, Entry.Nodes(0).Nodes(0).Text})
        Assert.Equal(Color.Black, Entry.ForeColor)
        ' The entry holds a copy, so later edits to the geometry's point do not reach it.
        Assert.NotSame(Editor.tvSelectedGeometry.SelectedNode.Tag, Entry.Tag)
        Host.SelectNode(0, 1)
        Assert.True(Editor.btnInsertBefore.Enabled)
        Editor.btnInsertBefore.PerformClick()
        ' The copied (2 2) goes before the second point, so (0 0, 1 1, 2 2) becomes (0 0, 2 2, 1
        ' 1, 2 2).
        Assert.Equal("LineString (0.0 0.0, 2.0 2.0, 1.0 1.0, 2.0 2.0)", Host.EditedWKT())
        ' The rows are rebuilt after the insert so that each one still holds its own point.
        AssertRowsFollowPoints(Editor.tvSelectedGeometry.Nodes(0).Nodes(0))
    End Sub

    <Fact>
    Public Sub CutMovesAPointToTheClipboard()
        Dim Host As New Host("POLYGON ((0 0, 10 0, 10 10, 0 10, 0 0))")
        Dim Editor = Host.Open()
        Host.SelectNode(0, 1)
        Editor.btnCut.PerformClick()
        ' Cutting the second position, (10 0), from the five-position ring leaves four, and the
        ' ring is still closed.
        Assert.Equal("Polygon ((0.0 0.0, 10.0 10.0, 0.0 10.0, 0.0 0.0))", Host.EditedWKT())
        Dim PointsNode = Editor.tvSelectedGeometry.Nodes(0).Nodes(0)
        AssertRowsFollowPoints(PointsNode)
        ' The readonly marks follow the ring's ends, so the new last row, Item(4), is readonly.
        Assert.Equal({"Item(1) (readonly)", "Item(2)", "Item(3)", "Item(4) (readonly)"}, PointsNode.Nodes.Cast(Of TreeNode).Select(Function(Node) Node.Text))
        Assert.Equal(10.0, Editor.tvGeometryClipboard.Nodes(0).Tag.X)
    End Sub

    <Fact>
    Public Sub ReplaceSetsANumberAPointAPointListAndAnExterior()
        Dim Host As New Host("GEOMETRYCOLLECTION (LINESTRING (0 0, 1 1), LINESTRING (5 5, 6 6, 7 7))")
        Dim Editor = Host.Open()
        ' The path goes second line, Points, second point, Y, value, which gives the number 6; a
        ' number entry has no children.
        Host.SelectNode(1, 0, 1, 1, 0)
        Editor.btnCopy.PerformClick()
        Assert.Equal({"6", "0"}, {Editor.tvGeometryClipboard.Nodes(0).Text, CStr(Editor.tvGeometryClipboard.Nodes(0).Nodes.Count)})
        Host.SelectNode(0, 0, 0, 0, 0)
        ' The 6 replaces the X value of the first line's first point, which gives (6 0).
        Editor.btnReplace.PerformClick()
        Host.SelectNode(1, 0, 2)
        Editor.btnCopy.PerformClick()
        Host.SelectNode(0, 0, 1)
        ' The whole point (7 7) from the second line replaces the first line's second point, (1
        ' 1).
        Editor.btnReplace.PerformClick()
        Assert.Equal("MultiLineString ((6.0 0.0, 7.0 7.0), (5.0 5.0, 6.0 6.0, 7.0 7.0))", Host.EditedWKT())
        ' The tree follows the change: under the first line's second point, the X value now shows
        ' 7.
        Assert.Equal("7", Editor.tvSelectedGeometry.Nodes(0).Nodes(0).Nodes(0).Nodes(1).Nodes(0).Nodes(0).Text)
        Host.SelectNode(1, 0)
        Editor.btnCopy.PerformClick()
        Host.SelectNode(0, 0)
        ' The second line's whole point list replaces the first line's, and the Points node stays
        ' selected with three rows.
        Editor.btnReplace.PerformClick()
        Dim PointsNode = Editor.tvSelectedGeometry.SelectedNode
        Assert.Equal({"Points", "Item(3)"}, {PointsNode.Text, PointsNode.LastNode.Text})
        AssertRowsFollowPoints(PointsNode)
        Assert.Equal("LineString (5.0 5.0, 6.0 6.0, 7.0 7.0)", Geometry2WKT(PointsNode.Parent.Tag, 1))

        Host = New Host("POLYGON ((0 0, 10 0, 10 10, 0 0), (1 1, 2 1, 2 2, 1 1))")
        Editor = Host.Open()
        Host.SelectNode(1, 0)
        Editor.btnCopy.PerformClick()
        ' In a polygon with holes, the first child is the exterior and the second holds the holes;
        ' the path 1, 0 picked the first hole.
        Assert.Equal("Exterior: PolygonGeometry", Host.SelectNode(0).Text)
        Editor.btnReplace.PerformClick()
        ' The copied hole's ring becomes the exterior, and the hole itself stays.
        Assert.Equal("Polygon ((1.0 1.0, 2.0 1.0, 2.0 2.0, 1.0 1.0), (1.0 1.0, 2.0 1.0, 2.0 2.0, 1.0 1.0))", Host.EditedWKT())
    End Sub

    <Fact>
    Public Sub DeleteRemovesAHoleTheHolesAMemberAndTheWholeGeometry()
        Dim Host As New Host("POLYGON ((0 0, 10 0, 10 10, 0 0), (1 1, 2 1, 2 2, 1 1), (3 3, 4 3, 4 4, 3 3))")
        Dim Editor = Host.Open()
        Host.SelectNode(1, 0)
        Editor.btnDelete.PerformClick()
        Assert.Equal("Polygon ((0.0 0.0, 10.0 0.0, 10.0 10.0, 0.0 0.0), (3.0 3.0, 4.0 3.0, 4.0 4.0, 3.0 3.0))", Host.EditedWKT())
        ' Only the second hole remains under the holes node.
        Assert.Equal(1, Editor.tvSelectedGeometry.Nodes(0).Nodes(1).Nodes.Count)
        Host.SelectNode(1)
        Editor.btnDelete.PerformClick()
        ' Deleting the holes node leaves no holes, and the geometry becomes a plain
        ' PolygonGeometry.
        Assert.Equal("PolygonGeometry", Editor.tvSelectedGeometry.Nodes(0).Text)

        Host = New Host("GEOMETRYCOLLECTION (POINT (1 2), LINESTRING (0 0, 1 1))")
        Editor = Host.Open()
        Host.SelectNode(0)
        Editor.btnDelete.PerformClick()
        ' Removing the point leaves one member, and a collection holding one line is written as
        ' that line.
        Assert.Equal("LineString (0.0 0.0, 1.0 1.0)", Host.EditedWKT())
        Host.SelectNode()
        ' The empty path selects the top node, and deleting the whole geometry asks for
        ' confirmation first.
        Assert.Equal({"Delete selected geometry"}, Host.Pressing("Yes", Sub() Editor.btnDelete.PerformClick()))
        Assert.Equal("no geometry", Editor.tvSelectedGeometry.Nodes(0).Text)
        Editor.btnSave.PerformClick()
        ' Saving with no geometry writes DBNull to the field.
        Assert.True(IsDBNull(Host.Field.Value))
    End Sub

    <Fact>
    Public Sub PointUpAndDownSwapThePointsAndTheSelectionFollows()
        Dim Host As New Host("LINESTRING (0 0, 1 1, 2 2)")
        Dim Editor = Host.Open()
        Host.SelectNode(0, 0)
        Editor.btnPointDown.PerformClick()
        Assert.Equal("LineString (1.0 1.0, 0.0 0.0, 2.0 2.0)", Host.EditedWKT())
        ' Moving the first point down swaps it with the second, and the selection moves with it to
        ' Item(2).
        Assert.Equal("Item(2)", Editor.tvSelectedGeometry.SelectedNode.Text)
        Editor.btnPointDown.PerformClick()
        Editor.btnPointUp.PerformClick()
        ' Moving down and then up puts the point back where it was.
        Assert.Equal("LineString (1.0 1.0, 0.0 0.0, 2.0 2.0)", Host.EditedWKT())
        Assert.Equal("Item(2)", Editor.tvSelectedGeometry.SelectedNode.Text)
        AssertRowsFollowPoints(Editor.tvSelectedGeometry.Nodes(0).Nodes(0))
    End Sub

    <Fact>
    Public Sub ReverseTurnsPolygonsLinesArcsAndComposites()
        Dim Host As New Host("POLYGON ((0 0, 10 0, 10 10, 0 0))")
        Dim Editor = Host.Open()
        Editor.btnReverse.PerformClick()
        ' Reversing a closed ring keeps its shared start and end and turns the inner points
        ' around, so (10 0) and (10 10) swap.
        Assert.Equal("Polygon ((0.0 0.0, 10.0 10.0, 10.0 0.0, 0.0 0.0))", Host.EditedWKT())
        Assert.Equal({"Item(1) (readonly)", "Item(2)", "Item(3)", "Item(4) (readonly)"}, Editor.tvSelectedGeometry.Nodes(0).Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(Node) Node.Text))

        Dim Arc As New ArcGeometry
        Arc.End.X = 4
        Host = New Host(Arc)
        Editor = Host.Open()
        Editor.btnReverse.PerformClick()
        Arc = Editor.tvSelectedGeometry.Nodes(0).Tag
        ' Reversing an arc swaps its start and end and flips the sign of the normal's K, which is
        ' -1 here.
        Assert.Equal({4.0, 0.0, -1.0}, {Arc.Start.X, Arc.End.X, Arc.Normal.K})
        ' The tree shows the change: the start's X value is 4, and the last node of the fifth
        ' child, K, holds -1.
        Assert.Equal({"4", "-1"}, {Editor.tvSelectedGeometry.Nodes(0).Nodes(0).Nodes(0).Nodes(0).Text, Editor.tvSelectedGeometry.Nodes(0).Nodes(4).LastNode.FirstNode.Text})

        Dim Composite As New CompositePolylineGeometry
        Composite.Add(WKT2Geometry("LINESTRING (0 0, 1 0)"))
        Composite.Add(New LineGeometry With {.Start = New PBasic.point With {.X = 1}, .End = New PBasic.point With {.X = 1, .Y = 5}})
        Host = New Host(Composite)
        Editor = Host.Open()
        Editor.btnReverse.PerformClick()
        ' The members swap order and each one is turned, so the join (1 0) appears twice in the
        ' written line.
        Assert.Equal("LineString (1.0 5.0, 1.0 0.0, 1.0 0.0, 0.0 0.0)", Host.EditedWKT())
        ' The former second member, a LineGeometry, now comes first.
        Assert.Equal("LineGeometry", Editor.tvSelectedGeometry.Nodes(0).Nodes(0).Text)
    End Sub

End Class
