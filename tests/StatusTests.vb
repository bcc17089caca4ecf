''' <summary>
''' The rules that enable the buttons and the context menu items, on the cases that decide them.
''' </summary>
Public Class StatusTests

    ''' <summary>Copy, Delete, Up, Down and Reverse on the selected node.</summary>
    Private Shared Function States(ByVal Host As Host, ByVal ParamArray Path() As Integer) As String
        ' With no indexes the path selects the root; the buttons are read only after the selection
        ' is set.
        Host.SelectNode(Path)
        With Host.Editor
            ' Each name loses its three-letter prefix, so "btnPointUp" becomes "PointUp". Names
            ' are joined in this fixed order, not by when they were enabled, and an empty string
            ' means no button is enabled.
            Return String.Join(" ", {.btnCopy, .btnDelete, .btnCut, .btnPointUp, .btnPointDown, .btnReverse}.Where(Function(Button) Button.Enabled).Select(Function(Button) Button.Name.Substring(3)))
        End With
    End Function

    <Fact>
    Public Sub TheSelectedNodeDecidesCopyDeleteUpDownAndReverse()
        Dim Host As New Host("POLYGON ((0 0, 10 0, 10 10, 0 10, 0 0), (1 1, 2 1, 2 2, 1 1))")
        Host.Open()
        Assert.Equal("Copy Delete Cut", States(Host))
        Assert.Equal("Copy Reverse", States(Host, 0))
        Assert.Equal("Copy", States(Host, 0, 0))
        Assert.Equal("Copy", States(Host, 0, 0, 0))
        ' Point 0 above is read-only, so point 1 can move down but not up.
        Assert.Equal("Copy Delete Cut PointDown", States(Host, 0, 0, 1))
        ' Point 3 can move up but not down, because the point after it is the read-only closing
        ' point.
        Assert.Equal("Copy Delete Cut PointUp", States(Host, 0, 0, 3))
        Assert.Equal("Copy Delete Cut", States(Host, 1))
        ' The only hole goes with its "Holes" node.
        Assert.Equal("Copy Reverse", States(Host, 1, 0))
        ' Nodes below a point, one and two levels down, allow only Copy.
        Assert.Equal("Copy", States(Host, 0, 0, 1, 0))
        Assert.Equal("Copy", States(Host, 0, 0, 1, 0, 0))

        Host = New Host(New TextPointGeometry With {.Text = "A"})
        Host.Open()
        ' On a text point, the root may still be deleted or cut, while child 1 offers not even
        ' Copy.
        Assert.Equal("", States(Host, 1))
        Assert.Equal("Copy", States(Host, 2))
        Assert.Equal("Copy", States(Host, 0))
        Assert.Equal("Copy Delete Cut", States(Host))

        Host = New Host(New RasterGeometry, 4)
        Host.Open()
        ' Here the root may be deleted or cut but not copied.
        Assert.Equal("Delete Cut", States(Host))
    End Sub

    ''' <summary>Delete and Insert before change the points while the same node stays selected.</summary>
    <Fact>
    Public Sub AnEditThatKeepsTheSelectedNodeSetsTheButtonsAgain()
        Dim Host As New Host("POLYGON ((0 0, 10 0, 10 10, 0 10, 0 0))")
        Host.Open()
        Host.SelectNode(0, 3)
        Host.Editor.btnDelete.PerformClick()
        ' Deleting point 3 leaves four points, so index 3 is now the read-only closing point and
        ' keeps only Copy.
        Assert.Equal("Copy", States(Host, 0, 3))

        Host = New Host("LINESTRING (1 1, 2 2, 3 3)")
        Host.Open()
        Host.SelectNode(0, 1)
        Host.Editor.btnDelete.PerformClick()
        ' Deleting the middle point leaves two points, with index 1 last, so it can move up but
        ' not down.
        Assert.Equal("Copy Delete Cut PointUp", States(Host, 0, 1))
        Host.Editor.btnCopy.PerformClick()
        Host.Editor.btnInsertBefore.PerformClick()
        ' Copying index 1 and inserting it before itself gives three points again, so index 1 can
        ' move both ways.
        Assert.Equal("Copy Delete Cut PointUp PointDown", States(Host, 0, 1))
    End Sub

    <Fact>
    Public Sub TheClipboardEntryDecidesInsertBeforeAndReplace()
        Dim Host As New Host("POLYGON ((0 0, 10 0, 10 10, 0 10, 0 0))")
        Dim Editor = Host.Open()
        Host.SelectNode(0, 1)
        Editor.btnCopy.PerformClick()
        Dim Point = {Host.SelectNode(0, 0).Text, Editor.btnInsertBefore.Enabled, Editor.btnReplace.Enabled,
                     Host.SelectNode(0, 4).Text, Editor.btnInsertBefore.Enabled, Editor.btnReplace.Enabled,
                     Host.SelectNode(0, 2).Text, Editor.btnInsertBefore.Enabled, Editor.btnReplace.Enabled}
        ' The first point takes neither insert nor replace. The closing point is read-only but
        ' still takes an insert before it, and a middle point takes both.
        Assert.Equal({"Item(1) (readonly)", False, False, "Item(5) (readonly)", True, False, "Item(3)", True, True}, Point)

        ' A point list replaces a polygon's only where it is closed.
        Host.SelectNode(0)
        Editor.btnCopy.PerformClick()
        Assert.False(Editor.btnInsertBefore.Enabled)
        Assert.True(Editor.btnReplace.Enabled)
        ' After Remove(5) the copied list is no longer closed. Selecting the root in between makes
        ' the selection change again.
        Editor.tvGeometryClipboard.SelectedNode.Tag.Remove(5)
        Host.SelectNode()
        Host.SelectNode(0)
        Assert.False(Editor.btnReplace.Enabled)

        ' A polygon goes before the root of an area, but not of a line, and replaces only an exterior.
        Host.SelectNode()
        Editor.btnCopy.PerformClick()
        Assert.True(Editor.btnInsertBefore.Enabled)
        Assert.False(Editor.btnReplace.Enabled)
        Editor.btnInsertBefore.PerformClick()
        ' Inserting the copied polygon before the root turns the area into a MultiPolygon of two
        ' equal squares.
        Assert.Equal("MultiPolygon (((0.0 0.0, 10.0 0.0, 10.0 10.0, 0.0 10.0, 0.0 0.0)), ((0.0 0.0, 10.0 0.0, 10.0 10.0, 0.0 10.0, 0.0 0.0)))", Host.EditedWKT())
        Host = New Host("LINESTRING (0 0, 1 1)", 1)
        ' Giving the existing form to the new host keeps the copied polygon on the clipboard for
        ' the line feature.
        Host.Extension.frmEditor = Editor
        Host.Open()
        Assert.False(Editor.btnInsertBefore.Enabled)
    End Sub

    <Fact>
    Public Sub WithoutASubtypeTheGeometryGivesItAndSaysSo()
        Dim Host As New Host("POLYGON ((0 0, 10 0, 10 10, 0 0))", -1)
        ' With subtype -1 the subtype comes from the geometry, and the dialog this raises is
        ' closed with OK.
        Assert.Equal({"Edit restriciton"}, Host.Pressing("OK", Sub() Host.Open()))
        Host.SelectNode()
        Host.Editor.btnCopy.PerformClick()
        Assert.True(Host.Editor.btnInsertBefore.Enabled)

        Host = New Host("", -1)
        ' An empty string stores DBNull, so the dialog is answered and the form ends up hidden.
        Assert.Equal({"No geometries"}, Host.Pressing("OK", Sub() Host.Open()))
        Assert.False(Host.Editor.Visible)
    End Sub

End Class
