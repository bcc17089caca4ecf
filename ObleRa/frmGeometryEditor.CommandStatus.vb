' Reverses the direction of the geometry selected in the editor tree, and decides which editing
' commands are enabled. The context menu's Opening handler and SetButtonEnableStatus both ask the
' same status functions, so a menu item and its matching toolbar button always agree. Those
' functions read shared form state: the selected tree node and its Tag, tnClipboardNode,
' bolGeometryIsReadonly and intGeometrySubtype. Tree text ending in " (readonly)" marks points
' that point edits must leave alone. The reverse handler edits the geometry objects held in node
' Tags, then updates the tree text so the tree shows the changed geometry.
Imports System.ComponentModel
Imports Intergraph.GeoMedia.PBasic

Partial Friend Class frmGeometryEditor
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Runs from both the menu item and the toolbar button. Both are enabled only when
  ''' ReverseDirectionStatus is true, so SelectedNode and its Tag are set and the Type is one of the
  ''' six handled below.
  ''' </summary>
  Private Sub cmnuReverseDirection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuReverseDirection.Click, btnReverse.Click
    Cursor = Cursors.WaitCursor

    'turn off refreshing
    tvSelectedGeometry.SuspendLayout()
    ' Paired with EndUpdate and ResumeLayout at the end, so the tree redraws once after all node
    ' changes.
    tvSelectedGeometry.BeginUpdate()

    'if this geometry is a linear geometry just swap the first two nodes
    If tvSelectedGeometry.SelectedNode.Tag.Type = "LineGeometry" Then
      ' For a line, only the first two child nodes are swapped.
      SwapNodes(tvSelectedGeometry.SelectedNode.Nodes.Item(0), tvSelectedGeometry.SelectedNode.Nodes.Item(1))
    ElseIf tvSelectedGeometry.SelectedNode.Tag.Type = "ArcGeometry" Then
      SwapNodes(tvSelectedGeometry.SelectedNode.Nodes.Item(0), tvSelectedGeometry.SelectedNode.Nodes.Item(1))
      ' The text is negated through late binding: the string is converted to a number and
      ' multiplied by -1, so "0.5" becomes -0.5 in the tree.
      tvSelectedGeometry.SelectedNode.Nodes.Item(4).LastNode.FirstNode.Text = -1 * tvSelectedGeometry.SelectedNode.Nodes.Item(4).LastNode.FirstNode.Text
      ' The object's normal K is flipped to match the text changed above, so the tree and the Tag
      ' stay in step.
      tvSelectedGeometry.SelectedNode.Tag.Normal.K = -1 * tvSelectedGeometry.SelectedNode.Tag.Normal.K
    ElseIf tvSelectedGeometry.SelectedNode.Tag.Type = "PolylineGeometry" Or tvSelectedGeometry.SelectedNode.Tag.Type = "PolygonGeometry" Then
      'if the geometry is a polygon, polyline grab the points and reverse
      ReverseGeometryDirection(tvSelectedGeometry.SelectedNode.Tag)
      ' The old child nodes are cleared before the refill from the reversed Points; without this
      ' the points would appear twice.
      tvSelectedGeometry.SelectedNode.Nodes.Clear()
      FillObjectIntoTreeview(tvSelectedGeometry.SelectedNode, tvSelectedGeometry.SelectedNode.Tag.Points, "Points")

      If tvSelectedGeometry.SelectedNode.Tag.Type = "PolygonGeometry" Then
        ' After the refill, the first and last entries under the first child get the read-only
        ' suffix again, which keeps them out of point edits.
        tvSelectedGeometry.SelectedNode.FirstNode.FirstNode.Text &= cPropertyLabelReadOnlySuffix
        tvSelectedGeometry.SelectedNode.FirstNode.LastNode.Text &= cPropertyLabelReadOnlySuffix
      End If
    ElseIf tvSelectedGeometry.SelectedNode.Tag.Type = "CompositePolylineGeometry" Or tvSelectedGeometry.SelectedNode.Tag.Type = "CompositePolygonGeometry" Then
      'if the geometry is a composite polyline or polygon reverse it and refill the treeview
      ReverseGeometryDirection(tvSelectedGeometry.SelectedNode.Tag)
      ' Composites are redrawn from the root Tag rather than from the selected node.
      FillSelectedGeometryInTreeview(tvSelectedGeometry.Nodes.Item(0).Tag)
    End If

    'Refresh the preview
    ShowPreview()

    'turn on refreshing of the treeview control
    tvSelectedGeometry.EndUpdate()
    tvSelectedGeometry.ResumeLayout()

    Cursor = Cursors.Default
  End Sub

  ''' <summary>
  ''' The status is worked out again each time the menu opens, so it always reflects the current
  ''' selection and clipboard.
  ''' </summary>
  Private Sub cmContextMenu_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmContextMenuSelectedObject.Opening
    cmnuCopy.Enabled = CopyStatus()
    cmnuInsertBefore.Enabled = InsertBeforeStatus()
    cmnuReplace.Enabled = ReplaceStatus()
    cmnuDelete.Enabled = DeleteStatus()
    ' Cut is allowed exactly where Delete is.
    cmnuCut.Enabled = cmnuDelete.Enabled
    ' False asks about moving up (the previous sibling) and True about moving down (the next
    ' sibling).
    cmnuPointUp.Enabled = PointUpDownStatus(False)
    cmnuPointDown.Enabled = PointUpDownStatus(True)
    cmnuReverseDirection.Enabled = ReverseDirectionStatus()
  End Sub

  ''' <summary>
  ''' Applies the same rules as the context menu to the toolbar, then sets the clipboard buttons
  ''' from the clipboard tree.
  ''' </summary>
  Private Sub SetButtonEnableStatus()
    btnCopy.Enabled = CopyStatus()
    btnInsertBefore.Enabled = InsertBeforeStatus()
    btnReplace.Enabled = ReplaceStatus()
    btnDelete.Enabled = DeleteStatus()
    btnCut.Enabled = btnDelete.Enabled
    btnPointUp.Enabled = PointUpDownStatus(False)
    btnPointDown.Enabled = PointUpDownStatus(True)
    btnReverse.Enabled = ReverseDirectionStatus()

    ' With an empty clipboard tree, every clipboard action is off.
    If tvGeometryClipboard.Nodes.Count = 0 Then
      btnSelectClipboardItem.Enabled = False
      btnDeleteClipboardItem.Enabled = False
      btnDeleteAllClipboardItem.Enabled = False
      btnOpenGeoJSONEditor.Enabled = False
      btnOpenWKTEditor.Enabled = False
    Else
      btnDeleteAllClipboardItem.Enabled = (tvGeometryClipboard.Nodes.Count > 0)
      If IsNothing(tvGeometryClipboard.SelectedNode) Then
        btnSelectClipboardItem.Enabled = False
        btnDeleteClipboardItem.Enabled = False
        btnOpenGeoJSONEditor.Enabled = False
        btnOpenWKTEditor.Enabled = False
      Else
        ' Selecting is allowed only for a top-level clipboard node drawn in the tree's default
        ' ForeColor.
        btnSelectClipboardItem.Enabled = (IsNothing(tvGeometryClipboard.SelectedNode.Parent) AndAlso tvGeometryClipboard.SelectedNode.ForeColor = tvGeometryClipboard.ForeColor)
        btnDeleteClipboardItem.Enabled = IsNothing(tvGeometryClipboard.SelectedNode.Parent)
        ' The GeoJSON and WKT editors need the opposite colour case: a top-level node whose
        ' ForeColor differs from the default, plus a clipboard Tag that is a geometry rather than
        ' a Vector, Points or point.
        btnOpenGeoJSONEditor.Enabled = (IsNothing(tvGeometryClipboard.SelectedNode.Parent) AndAlso (Not IsNothing(tnClipboardNode)) AndAlso (Not IsNothing(tnClipboardNode.Tag)) AndAlso
                                        (tvGeometryClipboard.SelectedNode.ForeColor <> tvGeometryClipboard.ForeColor AndAlso
                                        Not TypeOf (tnClipboardNode.Tag) Is Vector AndAlso Not TypeOf (tnClipboardNode.Tag) Is Points AndAlso Not TypeOf (tnClipboardNode.Tag) Is point))
        ' The WKT editor is enabled under the same conditions as the GeoJSON editor.
        btnOpenWKTEditor.Enabled = btnOpenGeoJSONEditor.Enabled
      End If
    End If
  End Sub

  ''' <summary>
  ''' Starts from true, and each disqualifying case turns it off: no selection, a raster root, an
  ''' unknown or coverage subtype, or an empty root.
  ''' </summary>
  Private Function CopyStatus() As Boolean
    Dim vEnabled As Boolean = True

    If IsNothing(tvSelectedGeometry.SelectedNode) Then
      vEnabled = False
    ElseIf tvSelectedGeometry.Nodes.Item(0).Text = "RasterGeometry" Then
      vEnabled = False
    ElseIf intGeometrySubtype = gmgstGeometrySubtype.unknown Or intGeometrySubtype = gmgstGeometrySubtype.Coverage Then
      vEnabled = False
    ElseIf tvSelectedGeometry.Nodes.Item(0).Nodes.Count = 0 Then
      vEnabled = False
    ElseIf IsNothing(tvSelectedGeometry.SelectedNode.Tag) Then
      ' An untagged node is copyable only as a value: a leaf whose own text is numeric, or a
      ' branch whose first child's text is numeric. For example, a leaf "12.5" passes and a leaf
      ' "X:" does not.
      If (tvSelectedGeometry.SelectedNode.Nodes.Count = 0 And Not IsNumeric(tvSelectedGeometry.SelectedNode.Text)) _
              OrElse (tvSelectedGeometry.SelectedNode.Nodes.Count > 0 AndAlso Not IsNumeric(tvSelectedGeometry.SelectedNode.FirstNode.Text)) Then
        vEnabled = False
      End If
    End If

    Return vEnabled
  End Function

  ''' <summary>
  ''' Starts from false; the ElseIf ladder stops at the first matching case, so the order of the
  ''' checks matters.
  ''' </summary>
  Private Function InsertBeforeStatus() As Boolean
    Dim vEnabled As Boolean = False

    If bolGeometryIsReadonly Then
      vEnabled = False
    ElseIf IsNothing(tnClipboardNode) Then
      'Let's check to see if a geometry object has been placed within the clipboard.
      vEnabled = False
    ElseIf IsNothing(tvSelectedGeometry.SelectedNode) Then
      'Let's check to see if a geometry object has been selected within the tree view.
      vEnabled = False
    ElseIf (IsNothing(tnClipboardNode.Tag) = True) Or (TypeOf (tnClipboardNode.Tag) Is Vector) Or (TypeOf (tnClipboardNode.Tag) Is Points) Then
      ' A clipboard holding nothing, a Vector or a bare Points collection is never inserted before
      ' anything.
      vEnabled = False
    ElseIf ((IsNothing(tvSelectedGeometry.SelectedNode.Tag) = True And (tvSelectedGeometry.SelectedNode.Text <> cNoGeometryLabel))) Or (TypeOf (tvSelectedGeometry.SelectedNode.Tag) Is Vector) Or (TypeOf (tvSelectedGeometry.SelectedNode.Tag) Is Points) Then
      ' An untagged target is allowed only when it is the no-geometry placeholder; Vector and
      ' Points targets are refused.
      vEnabled = False
    ElseIf (TypeOf tnClipboardNode.Tag Is point) Or (TypeOf tvSelectedGeometry.SelectedNode.Tag Is point) Then
      ' Points are inserted only point before point, and only inside a Points collection.
      If TypeOf tnClipboardNode.Tag Is point And TypeOf tvSelectedGeometry.SelectedNode.Tag Is point Then
        If TypeOf tvSelectedGeometry.SelectedNode.Parent.Tag Is Points Then
          ' The first point may take an insert only if it is not read-only. Any later point is
          ' allowed even when it is read-only, since the new point lands before it.
          If (IsNothing(tvSelectedGeometry.SelectedNode.PrevNode) = False) OrElse Not (tvSelectedGeometry.SelectedNode.Text Like "* (readonly)*") Then
            vEnabled = True
          Else
            vEnabled = False
          End If
        Else
          vEnabled = False
        End If
      Else
        vEnabled = False
      End If
    ElseIf tnClipboardNode.Tag.type = "TextPointGeometry" Then
      'Let's check to see if the geometry object within the textpoint box is of the same geometry subtype tvSelectedGeometry
      vEnabled = (tvSelectedGeometry.Nodes.Item(0).Text = cNoGeometryLabel) And (intGeometrySubtype = gmgstGeometrySubtype.Text)
    ElseIf (tvSelectedGeometry.Nodes.Item(0).Text = cNoGeometryLabel) OrElse ((tvSelectedGeometry.SelectedNode.Tag.Type <> "GeometryCollection") AndAlso (IsNothing(tvSelectedGeometry.SelectedNode.Parent) OrElse tvSelectedGeometry.SelectedNode.Parent.Tag.Type = "GeometryCollection")) Then
      'Let's check to see if the geometry object within the clipboard is of the same geometry subtype as the selected geometry object.
      If ((tnClipboardNode.Tag.Type = "PointGeometry") Or (tnClipboardNode.Tag.Type = "OrientedPointGeometry")) And ((intGeometrySubtype = gmgstGeometrySubtype.Point) Or (intGeometrySubtype = gmgstGeometrySubtype.Compound)) Then
        ' Each geometry family is accepted when the feature's subtype matches that family or is
        ' Compound.
        vEnabled = True
      ElseIf ((tnClipboardNode.Tag.Type = "LineGeometry") Or (tnClipboardNode.Tag.Type = "ArcGeometry") Or (tnClipboardNode.Tag.Type = "PolylineGeometry") Or (tnClipboardNode.Tag.Type = "CompositePolylineGeometry")) And ((intGeometrySubtype = gmgstGeometrySubtype.Line) Or (intGeometrySubtype = gmgstGeometrySubtype.Compound)) Then
        vEnabled = True
      ElseIf ((tnClipboardNode.Tag.Type = "RectangleGeometry") Or (tnClipboardNode.Tag.Type = "PolygonGeometry") Or (tnClipboardNode.Tag.Type = "BoundaryGeometry") Or (tnClipboardNode.Tag.Type = "CompositePolygonGeometry")) And ((intGeometrySubtype = gmgstGeometrySubtype.Area) Or (intGeometrySubtype = gmgstGeometrySubtype.Compound)) Then
        vEnabled = True
      ElseIf ((tnClipboardNode.Tag.Type = "GeometryCollection") And (tvSelectedGeometry.Nodes.Item(0).Text = cNoGeometryLabel)) Then
        ' A GeometryCollection goes only into an empty feature. Compound takes any collection;
        ' Line, Area and Point need GeometryCollectionSubtype to match; any other subtype leaves
        ' the result false.
        Select Case intGeometrySubtype
          Case gmgstGeometrySubtype.Compound
            vEnabled = True
          Case gmgstGeometrySubtype.Line, gmgstGeometrySubtype.Area, gmgstGeometrySubtype.Point
            vEnabled = (GeometryCollectionSubtype(tnClipboardNode.Tag) = intGeometrySubtype)
        End Select
      End If
    End If

    Return vEnabled
  End Function

  ''' <summary>
  ''' Replacement needs the clipboard content and the selected node to be of the same kind. It is
  ''' checked in order: both untagged, both vectors, both points, both Points collections, then area
  ''' geometries.
  ''' </summary>
  Private Function ReplaceStatus() As Boolean
    Dim vEnabled As Boolean = False

    If bolGeometryIsReadonly Then
      vEnabled = False
    ElseIf IsNothing(tnClipboardNode) Then
      'Let's check to see if a geometry object has been placed within the clipboard.
      vEnabled = False
    ElseIf IsNothing(tvSelectedGeometry.SelectedNode) Then
      'Let's check to see if a geometry object has been selected within the tree view.
      vEnabled = False
    ElseIf tvSelectedGeometry.Nodes.Item(0).Text = cNoGeometryLabel Then
      'If no geometry is specified for the feature there's nothing to replace.
      vEnabled = False
    ElseIf (IsNothing(tvSelectedGeometry.SelectedNode.Tag) = True And IsNothing(tnClipboardNode.Tag) = True) Then
      vEnabled = True
    ElseIf (TypeOf (tvSelectedGeometry.SelectedNode.Tag) Is Vector) And (TypeOf (tnClipboardNode.Tag) Is Vector) Then
      vEnabled = True
    ElseIf (TypeOf (tvSelectedGeometry.SelectedNode.Tag) Is point) And (TypeOf (tnClipboardNode.Tag) Is point) Then
      ' A read-only point, such as the start or end of a closed ring, cannot be replaced.
      If (tvSelectedGeometry.SelectedNode.Text Like "* (readonly)*") = False Then
        vEnabled = True
      Else
        vEnabled = False
      End If
    ElseIf (TypeOf (tvSelectedGeometry.SelectedNode.Tag) Is Points) And (TypeOf (tnClipboardNode.Tag) Is Points) Then
      ' A polygon's replacement Points must be closed: item 1 and item Count, using 1-based
      ' indexing, must agree in X, Y and Z. For example, (0,0,0),(1,0,0),(0,0,0) passes.
      If tvSelectedGeometry.SelectedNode.Parent.Tag.Type = "PolygonGeometry" Then
        If (tnClipboardNode.Tag.Item(1).X = tnClipboardNode.Tag.Item(tnClipboardNode.Tag.Count).X _
                And tnClipboardNode.Tag.Item(1).Y = tnClipboardNode.Tag.Item(tnClipboardNode.Tag.Count).Y _
                And tnClipboardNode.Tag.Item(1).Z = tnClipboardNode.Tag.Item(tnClipboardNode.Tag.Count).Z) Then 'A geometry must start and stop at the same point.
          vEnabled = True
        Else
          vEnabled = False
        End If
      Else
        ' For other geometries, Points are replaced only when their owner is the root or a member
        ' of a GeometryCollection.
        If (IsNothing(tvSelectedGeometry.SelectedNode.Parent.Parent) = True) OrElse (tvSelectedGeometry.SelectedNode.Parent.Parent.Tag.Type = "GeometryCollection") Then
          vEnabled = True
        Else
          vEnabled = False
        End If
      End If
    ElseIf (TypeOf tnClipboardNode.Tag Is RectangleGeometry) Or (TypeOf tnClipboardNode.Tag Is PolygonGeometry) Or (TypeOf tnClipboardNode.Tag Is CompositePolygonGeometry) Then
      'Make sure the exterior is replaced when pasting into Rectangle, Polygon, and Composite Polygons.
      If tvSelectedGeometry.SelectedNode.Text Like "Exterior: *" Then
        vEnabled = True
      Else
        vEnabled = False
      End If
    End If

    Return vEnabled
  End Function

  ''' <summary>
  ''' The root geometry, a "Holes" node, a member of a GeometryCollection or CompositePolylineGeometry,
  ''' and a point of a Points collection that isn't marked read-only: the cases of cmnuDelete_Click.
  ''' A member of a Holes collection only where another hole remains; the last goes with "Holes".
  ''' </summary>
  Private Function DeleteStatus() As Boolean
    Dim tnSelected As TreeNode = tvSelectedGeometry.SelectedNode

    If bolGeometryIsReadonly OrElse IsNothing(tnSelected) OrElse IsNothing(tnSelected.Tag) Then
      Return False
    ElseIf IsNothing(tnSelected.Parent) OrElse tnSelected.Text = "Holes" Then
      Return True
    ElseIf TypeOf tnSelected.Tag Is point Then
      ' Parent is non-null here because the root node already returned True above.
      Return TypeOf tnSelected.Parent.Tag Is Points AndAlso Not tnSelected.Text Like "* (readonly)*"
    Else
      Return (tnSelected.Parent.Tag.Type = "GeometryCollection" AndAlso (tnSelected.Parent.Text <> "Holes" OrElse tnSelected.Parent.Tag.Count > 1)) _
              OrElse tnSelected.Parent.Tag.Type = "CompositePolylineGeometry"
    End If
  End Function

  ''' <summary>
  ''' A point of a Points collection with a neighbour on that side, neither of them read-only.
  ''' </summary>
  Private Function PointUpDownStatus(ByVal Down As Boolean) As Boolean
    Dim tnSelected As TreeNode = tvSelectedGeometry.SelectedNode

    If bolGeometryIsReadonly OrElse IsNothing(tnSelected) OrElse Not TypeOf tnSelected.Tag Is point OrElse Not TypeOf tnSelected.Parent.Tag Is Points Then
      Return False
    End If
    ' At the first point going up, or the last point going down, there is no neighbour and the
    ' move is refused.
    Dim tnNeighbour As TreeNode = If(Down, tnSelected.NextNode, tnSelected.PrevNode)
    ' Neither point may be read-only, so the marked first and last points of a ring never move.
    Return Not IsNothing(tnNeighbour) AndAlso Not tnSelected.Text Like "* (readonly)*" AndAlso Not tnNeighbour.Text Like "* (readonly)*"
  End Function

  Private Function ReverseDirectionStatus() As Boolean
    Dim tnSelected As TreeNode = tvSelectedGeometry.SelectedNode

    ' Non-geometry Tags are filtered out first, so the late-bound read of Type below happens only
    ' on geometry objects.
    If bolGeometryIsReadonly OrElse IsNothing(tnSelected) OrElse IsNothing(tnSelected.Tag) OrElse TypeOf tnSelected.Tag Is point _
            OrElse TypeOf tnSelected.Tag Is Vector OrElse TypeOf tnSelected.Tag Is Points Then
      Return False
    End If
    ' The accepted types are the ones cmnuReverseDirection_Click has a branch for.
    Select Case tnSelected.Tag.Type
      Case "LineGeometry", "ArcGeometry", "PolylineGeometry", "PolygonGeometry", "CompositePolylineGeometry", "CompositePolygonGeometry"
        Return True
    End Select
    Return False
  End Function
End Class
