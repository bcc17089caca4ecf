''' <summary>
''' The clipboard list, the WKT and GeoJSON editors of its entries, and the map preview.
''' </summary>
Public Class ClipboardTests

    ''' <summary>Opens a polyline and copies its first and second point, in that order.</summary>
    Private Shared Function TwoEntries(ByRef Editor As frmGeometryEditor) As Host
        ' The third point, (2 2), is never copied, so callers can select a point that no entry
        ' came from.
        Dim Host As New Host("LINESTRING (0 0, 1 1, 2 2)")
        Editor = Host.Open()
        Host.SelectNode(0, 0)
        Editor.btnCopy.PerformClick()
        Host.SelectNode(0, 1)
        Editor.btnCopy.PerformClick()
        Return Host
    End Function

    <Fact>
    Public Sub SelectingAnEntryMakesItTheCurrentOne()
        Dim Editor As frmGeometryEditor = Nothing
        TwoEntries(Editor)
        Dim First = Editor.tvGeometryClipboard.Nodes(0), Second = Editor.tvGeometryClipboard.Nodes(1)
        ' After two copies, the newest entry is the current one and is drawn black, while the
        ' older entry is silver.
        Assert.Equal({Color.Silver, Color.Black}, {First.ForeColor, Second.ForeColor})
        ' The button stays off until the silver entry is selected below.
        Assert.False(Editor.btnSelectClipboardItem.Enabled)
        Editor.tvGeometryClipboard.SelectedNode = First
        Assert.True(Editor.btnSelectClipboardItem.Enabled)
        Editor.btnSelectClipboardItem.PerformClick()
        ' Making the first entry current turns it and its child node black, and turns the former
        ' current entry silver.
        Assert.Equal({Color.Black, Color.Silver, Color.Black}, {First.ForeColor, Second.ForeColor, First.Nodes(0).ForeColor})
        ' The selected entry is now the current one, so the button goes off again.
        Assert.False(Editor.btnSelectClipboardItem.Enabled)
    End Sub

    <Fact>
    Public Sub DeleteRemovesAnEntryAndDeleteAllEmptiesTheList()
        Dim Editor As frmGeometryEditor = Nothing
        Dim Host = TwoEntries(Editor)
        ' This deletes the entry that the last copy left selected, which is the current one, so
        ' the silver first entry remains and becomes the selection.
        Editor.btnDeleteClipboardItem.PerformClick()
        Assert.Equal("Point", Editor.tvGeometryClipboard.SelectedNode.Text)
        Assert.Equal(1, Editor.tvGeometryClipboard.Nodes.Count)
        ' The current entry is gone, so nothing can be inserted.
        Host.SelectNode(0, 2)
        Assert.False(Editor.btnInsertBefore.Enabled)
        ' Pressing answers each dialog shown during the action with the named button and returns
        ' their titles; exactly one confirmation must appear, and Yes lets the list be emptied.
        Assert.Equal({"Delete all items"}, Host.Pressing("Yes", Sub() Editor.btnDeleteAllClipboardItem.PerformClick()))
        Assert.Equal(0, Editor.tvGeometryClipboard.Nodes.Count)
        Assert.False(Editor.btnDeleteAllClipboardItem.Enabled)
    End Sub

    <Fact>
    Public Sub RenamingKeepsANumberANumberAndANameNotEmpty()
        Dim Editor As frmGeometryEditor = Nothing
        Dim Host = TwoEntries(Editor)
        ' The path leads from Points to the third point, then its X node, then the value node
        ' showing 2; copying that value adds a third entry whose text is the bare number.
        Host.SelectNode(0, 2, 0, 0)
        Editor.btnCopy.PerformClick()
        Dim Number = Editor.tvGeometryClipboard.Nodes(2), Named = Editor.tvGeometryClipboard.Nodes(1)
        ' EditLabel returns False when a label is refused; a number entry refuses text that can't
        ' be read as a number and reports it in an Invalid input dialog.
        Dim Titles = Host.Pressing("OK", Sub() Assert.False(Host.EditLabel(Editor.tvGeometryClipboard, Number, "two")))
        Assert.Equal({"Invalid input"}, Titles)
        Assert.True(Host.EditLabel(Editor.tvGeometryClipboard, Number, "2.5"))
        ' A point entry takes any name except an empty one.
        Assert.False(Host.EditLabel(Editor.tvGeometryClipboard, Named, ""))
        Assert.True(Host.EditLabel(Editor.tvGeometryClipboard, Named, "corner"))
        ' Coordinate labels inside an entry can't be renamed, and the last check shows that X is
        ' kept.
        Assert.False(Host.EditLabel(Editor.tvGeometryClipboard, Named.Nodes(0), "W"))
        Assert.Equal({"2.5", "corner", "X"}, {Number.Text, Named.Text, Named.Nodes(0).Text})
    End Sub

    ''' <summary>Copies the polygon to the clipboard and opens an editor on it with the button.</summary>
    Private Shared Function EditEntry(ByVal Host As Host, ByVal EditorButton As Func(Of frmGeometryEditor, Button), ByVal Answer As Action(Of Form)) As List(Of String)
        Dim Editor = Host.Open()
        Editor.btnCopy.PerformClick()
        ' The editor button is enabled only because an entry now exists to edit.
        Assert.True(EditorButton(Editor).Enabled)
        ' Answering runs the click and hands each dialog that opens to Answer; the returned list
        ' holds their titles in opening order.
        Return Host.Answering(Sub() EditorButton(Editor).PerformClick(), Answer)
    End Function

    <Fact>
    Public Sub TheWKTEditorGivesANewCurrentEntry()
        Dim Host As New Host("POLYGON ((0 0, 10 0, 10 10, 0 0))")
        Dim Shown As String = ""
        Dim Titles = EditEntry(Host, Function(Editor) Editor.btnOpenWKTEditor,
                               Sub(Dialog)
                                   Dim Text = CType(Dialog, frmWKTGeoJSONEditor).txtGeometryString
                                   Shown = Text.Text
                                   ' Moves the third point from (10 10) to (10 20) in the text;
                                   ' the match relies on the three-decimal form the editor writes.
                                   Text.Text = Shown.Replace("10.000 10.000", "10.000 20.000")
                                   Host.Press(Dialog, "OK")
                               End Sub)
        Assert.Equal({"Geometry edit (WKT)"}, Titles)
        ' There are three decimals because the default coordinate system has storage type 0, which
        ' is projected, and a projected precision of 3.
        Assert.Equal("Polygon ((0.000 0.000, 10.000 0.000, 10.000 10.000, 0.000 0.000))", Shown)
        Dim Entry = Host.Editor.tvGeometryClipboard.Nodes(1)
        ' OK adds the edited geometry as a new entry instead of changing the copied one; the new
        ' entry becomes current and selected, and the copied one turns silver.
        Assert.Equal({"PolygonGeometry", "Black"}, {Entry.Text, Entry.ForeColor.Name})
        Assert.Equal("Polygon ((0.0 0.0, 10.0 0.0, 10.0 20.0, 0.0 0.0))", Geometry2WKT(Entry.Tag, 1))
        Assert.Same(Entry, Host.Editor.tvGeometryClipboard.SelectedNode)
        Assert.Equal(Color.Silver, Host.Editor.tvGeometryClipboard.Nodes(0).ForeColor)
    End Sub

    <Fact>
    Public Sub TheGeoJSONEditorGivesANewCurrentEntry()
        Dim Host As New Host("POLYGON ((0 0, 10 0, 10 10, 0 0))")
        Host.GeoApp.Document.CoordSystemsMgr.CoordSystem.BaseStorageType = 1
        ' A geographic system with no decimals writes whole numbers, so each zero reads " 0.0" and
        ' the replace below turns (0 0) and (10 0) into (5 5) and (10 5) while 10.0 stays.
        Host.GeoApp.Document.CoordSystemsMgr.CoordSystem.RefSpaceMgr.UnitFormatSpec.GeogPrec = 0
        Dim Titles = EditEntry(Host, Function(Editor) Editor.btnOpenGeoJSONEditor,
                               Sub(Dialog)
                                   Dim Text = CType(Dialog, frmWKTGeoJSONEditor).txtGeometryString
                                   Assert.Contains("""Polygon""", Text.Text)
                                   Text.Text = Text.Text.Replace(" 0.0", " 5.0")
                                   Host.Press(Dialog, "OK")
                               End Sub)
        Assert.Equal({"Geometry edit (Geojson)"}, Titles)
        Assert.Equal("Polygon ((5.0 5.0, 10.0 5.0, 10.0 10.0, 5.0 5.0))", Geometry2WKT(Host.Editor.tvGeometryClipboard.SelectedNode.Tag, 1))
    End Sub

    <Fact>
    Public Sub ABrokenTextKeepsTheEditorOpenAndCancelLeavesTheClipboard()
        Dim Host As New Host("POLYGON ((0 0, 10 0, 10 10, 0 0))")
        Dim StillOpen As Boolean
        Dim Titles = EditEntry(Host, Function(Editor) Editor.btnOpenWKTEditor,
                               Sub(Dialog)
                                   ' The error dialog raised by the bad text is closed with OK so
                                   ' the editor can go on.
                                   If Not TypeOf Dialog Is frmWKTGeoJSONEditor Then
                                       Host.Press(Dialog, "OK")
                                       Return
                                   End If
                                   CType(Dialog, frmWKTGeoJSONEditor).txtGeometryString.Text = "POLYGON ((0 0, 10 zero"
                                   Host.Press(Dialog, "OK")
                                   ' The editor is still visible after OK, so bad text does not
                                   ' close it.
                                   StillOpen = Dialog.Visible
                                   Host.Press(Dialog, "Cancel")
                               End Sub)
        Assert.Equal({"Geometry edit (WKT)", "Geometry error"}, Titles)
        Assert.True(StillOpen)
        ' Cancel added no entry, and the copied entry stays current.
        Assert.Equal(1, Host.Editor.tvGeometryClipboard.Nodes.Count)
        Assert.Equal(Color.Black, Host.Editor.tvGeometryClipboard.Nodes(0).ForeColor)
    End Sub

    <Fact>
    Public Sub ThePreviewShowsTheSelectedPartTheWholeGeometryAndTheClipboardEntry()
        Dim Host As New Host("POLYGON ((0 0, 10 0, 10 10, 0 0))")
        Dim Editor = Host.Open()
        Dim Map = Host.GeoApp.ActiveWindow.MapView
        Host.SelectNode(0, 1)
        Editor.btnCopy.PerformClick()
        ' With a point selected and one entry, four geometries are drawn; the first is the
        ' selected point (10 0), and each checkbox below removes two of them.
        Assert.Equal({"PointGeometry", "GeometryCollection", "PointGeometry", "PointGeometry"}, Map.Geometries.Select(Function(Geometry) CStr(Geometry.Type)))
        Assert.Equal(10.0, Map.Geometries(0).Origin.X)
        Editor.chkShowSelectedGeometry.Checked = False
        Assert.Equal(2, Map.Geometries.Count)
        Editor.chkShowClipboardGeometry.Checked = False
        Assert.Empty(Map.Geometries)
        Editor.chkShowSelectedGeometry.Checked = True
        ' Another map window becomes the active one: the preview leaves the first for it.
        Host.GeoApp.ActiveWindow = New Intergraph.GeoMedia.PView.Window
        Host.SelectNode(0, 0)
        ' Once the active window changed, the preview left the old view, which is now empty.
        Assert.Empty(Map.Geometries)
        Map = Host.GeoApp.ActiveWindow.MapView
        Assert.NotEmpty(Map.Geometries)
        Host.GeoApp.ActiveWindow.Type = "DataWindow"
        ' When the active window is not a map window, the preview is removed from the view it was
        ' drawn in.
        Host.SelectNode(0)
        Assert.Empty(Map.Geometries)
    End Sub

    <Fact>
    Public Sub SavingOnePreviewColourKeepsTheOther()
        Dim Settings = Global.ObleRa.My.MySettings.Default
        ' Without the file that Mono keeps the user's settings in, both colours start at their defaults.
        Dim Provider = GetType(Uri).Assembly.GetType("System.Configuration.CustomizableFileSettingsProvider")
        ' Reflection reads Mono's static, non-public path of the user settings file and deletes
        ' that file.
        IO.File.Delete(Provider.GetProperty("UserLocalFullPath", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing))
        ' Reload makes the default settings object read its values again, now with no file behind
        ' it.
        Settings.Reload()
        Dim Editor = New Host("POINT (1 2)").Open()
        Assert.Equal({"Color"}, Host.Pressing("OK", Sub() Editor.btnPreviewColorSelectObject.PerformClick()))
        ' A new settings object reads what was written to the file rather than what the default
        ' instance holds in memory.
        Dim Saved As New Global.ObleRa.My.MySettings
        ' The clipboard colour, which the dialog never touched, comes back from the file along
        ' with the other.
        Assert.Equal({Color.Red, Color.Blue}, {Saved.PreviewColorSelectObject, Saved.PreviewColorClipboard})
    End Sub

End Class
