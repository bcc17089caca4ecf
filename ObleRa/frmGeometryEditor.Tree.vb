Imports Intergraph.GeoMedia.PBasic

Partial Friend Class frmGeometryEditor
    Inherits System.Windows.Forms.Form

    ' This part fills the tree views: a node per geometry, point, vector or Points collection, with
    ' its Tag the object itself, and a node per number or text property whose only child holds
    ' the value's text.

    ''' <summary>
    ''' Clears the tree and fills it for the geometry; Nothing gives the "no geometry" root.
    ''' </summary>
    Private Sub FillSelectedGeometryInTreeview(ByVal GeometryObject As Object)
        Dim tnRoot As TreeNode
        tvSelectedGeometry.Nodes.Clear()
        If IsNothing(GeometryObject) Then
            tnRoot = tvSelectedGeometry.Nodes.Add(cNoGeometryLabel)
        Else
            tnRoot = AddObjectNode(tvSelectedGeometry.Nodes, GeometryObject, GeometryObject.Type)
            LabelReadOnlyPoints(tnRoot, bolGeometryIsReadonly)
        End If
        tvSelectedGeometry.SelectedNode = tnRoot
        tnRoot.Expand()
        SetButtonEnableStatus()
    End Sub

    ''' <summary>
    ''' Adds a root to the clipboard list that holds an independent copy of the object, and makes
    ''' it the current entry.
    ''' </summary>
    Private Sub CopyTagdataAndFillInClipboardTreeview(ByVal TagObject As Object)
        Dim objCopy As Object = CloneGeometryObject(TagObject)
        Dim strLabel As String
        If TypeOf objCopy Is point Then
            strLabel = gmgtGeometryType.Point
        ElseIf TypeOf objCopy Is Vector Then
            strLabel = gmgtGeometryType.Vector
        ElseIf TypeOf objCopy Is Points Then
            strLabel = gmgeomPropertyName.Points
        Else
            strLabel = objCopy.Type
        End If
        tnClipboardNode = AddObjectNode(tvGeometryClipboard.Nodes, objCopy, strLabel)
    End Sub

    Private Function FillObjectIntoTreeview(ByVal ParentNode As TreeNode, ByVal TagObject As Object, ByVal Label As String) As TreeNode
        Return AddObjectNode(ParentNode.Nodes, TagObject, Label)
    End Function

    Private Function FillPointIntoTreeview(ByVal ParentNode As TreeNode, ByVal PointObject As Object, ByVal Label As String) As TreeNode
        Return AddObjectNode(ParentNode.Nodes, PointObject, Label)
    End Function

    Private Function AddObjectNode(ByVal Nodes As TreeNodeCollection, ByVal TagObject As Object, ByVal Label As String) As TreeNode
        Dim tnNode As TreeNode = Nodes.Add(Label)
        tnNode.Tag = TagObject
        If TypeOf TagObject Is point Then
            AddPropertyNodes(tnNode, gmgeomPropertyName.X, gmgeomPropertyName.Y, gmgeomPropertyName.Z)
        ElseIf TypeOf TagObject Is Vector Then
            AddPropertyNodes(tnNode, gmgeomPropertyName.I, gmgeomPropertyName.J, gmgeomPropertyName.K)
        ElseIf TypeOf TagObject Is Points Then
            For i As Integer = 1 To TagObject.Count
                FillPointIntoTreeview(tnNode, TagObject.Item(i), gmgeomPropertyName.Item & "(" & i & ")")
            Next
        Else
            Select Case TagObject.Type
                Case gmgtGeometryType.PointGeometry
                    AddPropertyNodes(tnNode, gmgeomPropertyName.Origin)
                Case gmgtGeometryType.OrientedPointGeometry
                    AddPropertyNodes(tnNode, gmgeomPropertyName.Origin, gmgeomPropertyName.Orientation)
                Case gmgtGeometryType.TextPointGeometry
                    AddPropertyNodes(tnNode, gmgeomPropertyName.Origin, gmgeomPropertyName.Text, gmgeomPropertyName.Rotation, gmgeomPropertyName.Alignment)
                Case gmgtGeometryType.LineGeometry
                    AddPropertyNodes(tnNode, gmgeomPropertyName.Startpoint, gmgeomPropertyName.Endpoint)
                Case gmgtGeometryType.ArcGeometry
                    ' Reverse reads Normal as the fifth child.
                    AddPropertyNodes(tnNode, gmgeomPropertyName.Startpoint, gmgeomPropertyName.Endpoint, gmgeomPropertyName.Radius, gmgeomPropertyName.GreaterThanPi, gmgeomPropertyName.Normal)
                Case gmgtGeometryType.PolylineGeometry, gmgtGeometryType.PolygonGeometry
                    AddPropertyNodes(tnNode, gmgeomPropertyName.Points)
                Case gmgtGeometryType.RectangleGeometry
                    AddPropertyNodes(tnNode, gmgeomPropertyName.Origin, gmgeomPropertyName.Width, gmgeomPropertyName.Height, gmgeomPropertyName.Rotation)
                Case gmgtGeometryType.RasterGeometry
                    AddPropertyNodes(tnNode, gmgeomPropertyName.FileName)
                Case gmgtGeometryType.BoundaryGeometry
                    FillObjectIntoTreeview(tnNode, TagObject.Exterior, cPropertyLabelExteriorPrefix & TagObject.Exterior.Type)
                    FillObjectIntoTreeview(tnNode, TagObject.Holes, gmgeomPropertyName.Holes)
                Case gmgtGeometryType.GeometryCollection, gmgtGeometryType.CompositePolylineGeometry, gmgtGeometryType.CompositePolygonGeometry
                    For i As Integer = 1 To TagObject.Count
                        FillObjectIntoTreeview(tnNode, TagObject.Item(i), TagObject.Item(i).Type)
                    Next
            End Select
        End If
        Return tnNode
    End Function

    ''' <summary>
    ''' A point, vector or Points property gets a node of its own; any other gets a node with the
    ''' property's name and one child with the value's text.
    ''' </summary>
    Private Sub AddPropertyNodes(ByVal tnNode As TreeNode, ByVal ParamArray PropertyNames() As String)
        For Each strProperty As String In PropertyNames
            Dim objValue As Object = CallByName(tnNode.Tag, strProperty, CallType.Get)
            If TypeOf objValue Is point OrElse TypeOf objValue Is Vector OrElse TypeOf objValue Is Points Then
                FillObjectIntoTreeview(tnNode, objValue, strProperty)
            Else
                tnNode.Nodes.Add(If(strProperty = gmgeomPropertyName.Rotation, cPropertyLabelRotation, strProperty)).Nodes.Add(CStr(objValue))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Marks the points below the node read-only: all of them where the geometry is read-only,
    ''' else the first and the last point of a polygon, which keep it closed.
    ''' </summary>
    Private Sub LabelReadOnlyPoints(ByVal tnGeometry As TreeNode, ByVal GeometryIsReadonly As Boolean)
        For Each tnChild As TreeNode In tnGeometry.Nodes
            If Not TypeOf tnChild.Tag Is point Then
                LabelReadOnlyPoints(tnChild, GeometryIsReadonly)
            ElseIf (GeometryIsReadonly OrElse (TypeOf tnGeometry.Tag Is Points AndAlso tnGeometry.Parent.Tag.Type = gmgtGeometryType.PolygonGeometry _
                    AndAlso (IsNothing(tnChild.PrevNode) OrElse IsNothing(tnChild.NextNode)))) AndAlso Not tnChild.Text Like "* (readonly)*" Then
                tnChild.Text &= cPropertyLabelReadOnlySuffix
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies the value texts of the X/Y/Z (I/J/K) children from one point or vector node to
    ''' another.
    ''' </summary>
    Private Sub CopyPointOrVectorNodeLabels(ByVal tnSource As TreeNode, ByVal tnTarget As TreeNode)
        For i As Integer = 0 To tnSource.Nodes.Count - 1
            tnTarget.Nodes(i).FirstNode.Text = tnSource.Nodes(i).FirstNode.Text
        Next
    End Sub

    ''' <summary>
    ''' Swaps the coordinates of the two nodes' points and their value texts; each node keeps its
    ''' Tag and its text.
    ''' </summary>
    Private Sub SwapNodes(ByVal tnFirst As TreeNode, ByVal tnSecond As TreeNode)
        For i As Integer = 0 To tnFirst.Nodes.Count - 1
            Dim strProperty As String = tnFirst.Nodes(i).Text
            Dim objValue As Object = CallByName(tnFirst.Tag, strProperty, CallType.Get)
            CallByName(tnFirst.Tag, strProperty, CallType.Let, CallByName(tnSecond.Tag, strProperty, CallType.Get))
            CallByName(tnSecond.Tag, strProperty, CallType.Let, objValue)
            Dim strText As String = tnFirst.Nodes(i).FirstNode.Text
            tnFirst.Nodes(i).FirstNode.Text = tnSecond.Nodes(i).FirstNode.Text
            tnSecond.Nodes(i).FirstNode.Text = strText
        Next
    End Sub

End Class
