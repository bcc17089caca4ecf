<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class EditorTests

    <Fact>
    Public Sub OpensTheEditorOnTheFeaturesGeometry()
        Dim Host As New Host("POLYGON ((0 0, 10 0, 10 10, 0 0))")
        Dim Editor = Host.Open()
        Assert.True(Editor.Visible)
        Dim Root = Editor.tvSelectedGeometry.Nodes(0)
        Assert.Equal("PolygonGeometry", Root.Text)
        Assert.Equal(4, Root.Nodes(0).Nodes.Count)
        Assert.Equal("10", Root.Nodes(0).Nodes(1).Nodes(0).Nodes(0).Text)
        Editor.btnCancel.PerformClick()
    End Sub

End Class
