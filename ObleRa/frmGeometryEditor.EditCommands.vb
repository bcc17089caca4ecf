Option Explicit On
Imports System.Collections.ObjectModel
Imports System.Runtime.CompilerServices
Imports Intergraph.GeoMedia
Imports Intergraph.GeoMedia.PBasic

Partial Friend Class frmGeometryEditor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Inserts the clipboard content at the selected node. A point becomes a new ring point at that
    ''' position. Anything else goes into the enclosing geometry collection, or into a new
    ''' collection at the root.
    ''' </summary>
    Private Sub cmnuInsertBefore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuInsertBefore.Click, btnInsertBefore.Click

        Me.Cursor = Cursors.WaitCursor
        Me.tvSelectedGeometry.SuspendLayout()
        Me.tvSelectedGeometry.BeginUpdate()

        If TypeOf tnClipboardNode.Tag Is PBasic.point Then
            'We add a point next to a point, hence increase the number of points
            Dim ptNew As PBasic.point = DirectCast(objGeoApp.CreateService("GeoMedia.Point"), PBasic.point)
            ptNew.X = tnClipboardNode.Tag.X
            ptNew.Y = tnClipboardNode.Tag.Y
            ptNew.Z = tnClipboardNode.Tag.Z
            'For Each (lng- and latitude) label, also being read only in case the original had a "readonly"-extension
            Dim bReadonly As Boolean = tvSelectedGeometry.SelectedNode.Parent.LastNode.Text Like "* (readonly)*"
            tvSelectedGeometry.SelectedNode.Parent.Nodes.Add(tvSelectedGeometry.SelectedNode.Parent.LastNode.Clone())
            ' Count is taken after the Add, so with five nodes the new one reads "Item(5)".
            tvSelectedGeometry.SelectedNode.Parent.LastNode.Text = "Item(" & tvSelectedGeometry.SelectedNode.Parent.Nodes.Count & ")"
            If bReadonly Then
                tvSelectedGeometry.SelectedNode.Parent.LastNode.Text &= cPropertyLabelReadOnlySuffix
                tvSelectedGeometry.SelectedNode.Parent.LastNode.PrevNode.Text = Replace(tvSelectedGeometry.SelectedNode.Parent.LastNode.PrevNode.Text, cPropertyLabelReadOnlySuffix, "")
            End If

            'Move down all points (children) according to the new insert
            For ii As Integer = tvSelectedGeometry.SelectedNode.Parent.Nodes.Count - 1 To tvSelectedGeometry.SelectedNode.Index + 1 Step -1
                CopyPointOrVectorNodeLabels(tvSelectedGeometry.SelectedNode.Parent.Nodes.Item(ii - 1), tvSelectedGeometry.SelectedNode.Parent.Nodes.Item(ii))
                tvSelectedGeometry.SelectedNode.Parent.Nodes.Item(ii).Tag = tvSelectedGeometry.SelectedNode.Parent.Nodes.Item(ii - 1).Tag
            Next

            'Add the new point to the LinearRing
            tvSelectedGeometry.SelectedNode.Parent.Tag.Add(ptNew, tvSelectedGeometry.SelectedNode.Index + 1)
            tvSelectedGeometry.SelectedNode.Tag = ptNew

            CopyPointOrVectorNodeLabels(tnClipboardNode, tvSelectedGeometry.SelectedNode)

        ElseIf tvSelectedGeometry.Nodes(0).Text = cNoGeometryLabel Then
            'There's no geometry in the current property, just replace the "no geometry" with the clip board object 
            FillSelectedGeometryInTreeview(CloneGeometryObject(tnClipboardNode.Tag))

        ElseIf IsNothing(tvSelectedGeometry.SelectedNode.Parent) Then
            ' The root has no parent, so the clipboard object and the current geometry are wrapped
            ' in a new collection, with the clipboard first.
            Dim Coll As GeometryCollection = DirectCast(objGeoApp.CreateService("GeoMedia.GeometryCollection"), GeometryCollection)
            'Add at Index 1
            Coll.Add(CloneGeometryObject(tnClipboardNode.Tag))
            'Add at end
            Coll.Add(CloneGeometryObject(tvSelectedGeometry.SelectedNode.Tag))
            FillSelectedGeometryInTreeview(Coll)

        ElseIf tvSelectedGeometry.SelectedNode.Parent.Tag.Type = "GeometryCollection" Then
            'add an object to the GeometryCollection
            tvSelectedGeometry.SelectedNode.Parent.Tag.Add(CloneGeometryObject(tnClipboardNode.Tag), tvSelectedGeometry.SelectedNode.Index + 1)
            FillSelectedGeometryInTreeview(tvSelectedGeometry.Nodes(0).Tag)
        End If

        ' Every branch falls through to here, keeping BeginUpdate and EndUpdate paired.
        ShowPreview()
        tvSelectedGeometry.EndUpdate()
        tvSelectedGeometry.ResumeLayout()
        ' The selected node may stay the same while the tree changes, so no AfterSelect sets the buttons.
        SetButtonEnableStatus()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Replaces the selected value, point, vector, exterior ring or points collection with the
    ''' clipboard content.
    ''' </summary>
    Private Sub cmnuReplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuReplace.Click, btnReplace.Click

        Me.Cursor = Cursors.WaitCursor
        Me.tvSelectedGeometry.SuspendLayout()
        Me.tvSelectedGeometry.BeginUpdate()

        If IsNothing(tnClipboardNode.Tag) Then
            ' A selected property node is swapped for its first child, the value node, so that the
            ' property becomes its parent.
            If (tvSelectedGeometry.SelectedNode.Nodes.Count > 0) Then
                'Rotation node has been selected on adding Value node, then will clash with value
                tvSelectedGeometry.SelectedNode = tvSelectedGeometry.SelectedNode.FirstNode
            End If
            Dim strParent As String = tvSelectedGeometry.SelectedNode.Parent.Text
            strParent = Replace(strParent, cPropertyLabelRotation, "Rotation")
            ' CDbl raises an error if the clipboard text is not numeric.
            Dim dblValue As Double = CDbl(tnClipboardNode.Text)
            ' Only the rotation label is changed by the Replace above, so a difference means a
            ' rotation. Mod keeps the sign: 450 becomes 90 and -30 stays -30.
            If strParent <> tvSelectedGeometry.SelectedNode.Parent.Text Then
                'Same just for safety measures
                dblValue = dblValue Mod 360.0
            End If
            ' The value node's grandparent holds the geometry whose property is set by name.
            CallByName(tvSelectedGeometry.SelectedNode.Parent.Parent.Tag, strParent, CallType.Let, dblValue)
            tvSelectedGeometry.SelectedNode.Text = CStr(dblValue)

        ElseIf TypeOf tnClipboardNode.Tag Is PBasic.point Or TypeOf tnClipboardNode.Tag Is Vector Then
            CopyPointOrVectorNodeLabels(tnClipboardNode, tvSelectedGeometry.SelectedNode)

            With tvSelectedGeometry.SelectedNode
                If TypeOf tnClipboardNode.Tag Is PBasic.point Then
                    .Tag.X = tnClipboardNode.Tag.X
                    .Tag.Y = tnClipboardNode.Tag.Y
                    .Tag.Z = tnClipboardNode.Tag.Z
                Else
                    .Tag.I = tnClipboardNode.Tag.I
                    .Tag.J = tnClipboardNode.Tag.J
                    .Tag.K = tnClipboardNode.Tag.K
                End If
            End With

        ElseIf tvSelectedGeometry.SelectedNode.Text Like "Exterior: *" Then
            tvSelectedGeometry.SelectedNode.Parent.Tag.Exterior = CloneGeometryObject(tnClipboardNode.Tag)
            FillSelectedGeometryInTreeview(tvSelectedGeometry.Nodes(0).Tag)

        ElseIf TypeOf tnClipboardNode.Tag Is Points Then
            'Replace the entire points collection with the clipboard point collection
            'To work, we have to able to delete ALL objects in the Points CHILD collection 
            'within the actually selected collection, before adding points from the Points
            'collection in ClipBoard

            'CAREFUL: Since the points in the clipboard might originally come from another geometry object
            '         we need to move it to an intermediate Polyline object
            Dim Line As PolylineGeometry = DirectCast(objGeoApp.CreateService("GeoMedia.PolylineGeometry"), PolylineGeometry)
            For ii As Integer = 1 To tnClipboardNode.Tag.Count
                Line.Points.Add(tnClipboardNode.Tag(ii))
            Next
            ' Cloning the intermediate polyline gives points that are not shared with the
            ' clipboard's source geometry.
            Line = DirectCast(CloneGeometryObject(Line), PolylineGeometry)
            'Remove from the Points Collection
            tvSelectedGeometry.SelectedNode.FirstNode.Nodes.Clear()
            ' Count is read once when the loop starts, so removing item 1 that many times empties
            ' the collection even as it shrinks.
            For ii As Integer = 1 To tvSelectedGeometry.SelectedNode.Tag.Count
                tvSelectedGeometry.SelectedNode.Tag.Remove(1)
            Next
            For ii As Integer = 1 To Line.Points.Count
                tvSelectedGeometry.SelectedNode.Tag.Add(Line.Points.Item(ii))
            Next
            Line = Nothing
            ' The With holds the parent reference taken before the selected node is removed below.
            With tvSelectedGeometry.SelectedNode.Parent
                tvSelectedGeometry.SelectedNode.Remove()
                tvSelectedGeometry.SelectedNode = FillObjectIntoTreeview(.Self(), .Tag.Points, "Points")
                tvSelectedGeometry.SelectedNode.Expand()
                LabelReadOnlyPoints(tvSelectedGeometry.SelectedNode.Parent, False)
            End With

        End If

        ShowPreview()
        tvSelectedGeometry.EndUpdate()
        tvSelectedGeometry.ResumeLayout()
        SetButtonEnableStatus()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Deletes the selected point, holes, member or whole geometry, and folds collections back to
    ''' one shape when a single member remains.
    ''' </summary>
    Private Sub cmnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuDelete.Click, btnDelete.Click

        Me.Cursor = Cursors.WaitCursor
        Me.tvSelectedGeometry.SuspendLayout()
        Me.tvSelectedGeometry.BeginUpdate()

        'There are two delete operations for the points:
        'a) A main point and it's linear ring points with lng- &latitude, z-value and distance/bearing
        '   being treated as a single unit
        'b) Specific property value handles
        If TypeOf tvSelectedGeometry.SelectedNode.Tag Is PBasic.point Then

            ' Index + 1 turns the 0-based tree index into the 1-based collection position.
            tvSelectedGeometry.SelectedNode.Parent.Tag.Remove(tvSelectedGeometry.SelectedNode.Index + 1)

            'Increment down all points
            Dim tnPoint As TreeNode = tvSelectedGeometry.SelectedNode
            ' Rebuilds the children of each node from the selected one down to the one before the
            ' last, which is removed afterwards.
            Do While Not IsNothing(tnPoint.NextNode)
                tnPoint.Tag = tnPoint.NextNode.Tag
                tnPoint.Nodes.Clear()
                Dim tnNewPoint As TreeNode = FillPointIntoTreeview(tnPoint, tnPoint.Tag, tnPoint.Text)
                For idxPoint As Integer = 0 To tnNewPoint.Nodes.Count - 1
                    tnPoint.Nodes.Add(tnNewPoint.Nodes(idxPoint).Clone())
                Next
                tnPoint.FirstNode.Remove()
                tnPoint = tnPoint.NextNode
            Loop

            'Handle labels for read only strings
            If tvSelectedGeometry.SelectedNode.Parent.LastNode.Text Like "* (readonly)*" Then
                tvSelectedGeometry.SelectedNode.Parent.LastNode.PrevNode.Text &= cPropertyLabelReadOnlySuffix
            End If
            ' The tree drops its last node instead of the selected one, so the Item(n) labels stay
            ' numbered 1 to n after the rebuild above.
            tvSelectedGeometry.SelectedNode.Parent.LastNode.Remove()

        ElseIf IsNothing(tvSelectedGeometry.SelectedNode.Parent) Then
            ' DefaultButton2 makes No the default answer, so Enter does not clear the geometry.
            If MsgBox(My.Resources.frmGeometryEditorStrings.msgDeleteGeometry, _
                      MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo, My.Resources.frmGeometryEditorStrings.tleDeleteGeometry) = MsgBoxResult.Yes Then
                FillSelectedGeometryInTreeview(Nothing)
            End If

        ElseIf tvSelectedGeometry.SelectedNode.Text Like "Holes" Then
            If IsNothing(tvSelectedGeometry.SelectedNode.Parent.Parent) Then
                'Remove holes from Polygon without changing to Polyline
                FillSelectedGeometryInTreeview(tvSelectedGeometry.SelectedNode.PrevNode.Tag)
            Else
                'Add new LinearRing from holes(1) at index of selected node
                tvSelectedGeometry.SelectedNode.Parent.Parent.Tag.Add(tvSelectedGeometry.SelectedNode.PrevNode.Tag, tvSelectedGeometry.SelectedNode.Parent.Index + 1)
                'Remove old holes collection
                tvSelectedGeometry.SelectedNode.Parent.Parent.Tag.Remove(tvSelectedGeometry.SelectedNode.Parent.Index + 2)
                FillSelectedGeometryInTreeview(tvSelectedGeometry.Nodes(0).Tag)
            End If

        ElseIf tvSelectedGeometry.SelectedNode.Parent.Tag.Type = "GeometryCollection" Then
            tvSelectedGeometry.SelectedNode.Parent.Tag.Remove(tvSelectedGeometry.SelectedNode.Index + 1)
            ' A Holes collection may keep a single member. Any other collection left with one
            ' member is replaced by that member.
            If tvSelectedGeometry.SelectedNode.Parent.Tag.Count = 1 And tvSelectedGeometry.SelectedNode.Parent.Text <> "Holes" Then
                'Cannot delete last child, hence replacing the collection with it
                FillSelectedGeometryInTreeview(tvSelectedGeometry.SelectedNode.Parent.Tag.Item(1))
            Else
                tvSelectedGeometry.SelectedNode.Remove()
            End If

        ElseIf tvSelectedGeometry.SelectedNode.Parent.Tag.Type = "CompositePolylineGeometry" Then
            tvSelectedGeometry.SelectedNode.Parent.Tag.Remove(tvSelectedGeometry.SelectedNode.Index + 1)
            If tvSelectedGeometry.SelectedNode.Parent.Tag.Count = 1 Then
                'Cannot delete last child, hence replacing the polyline with the polyline itself
                If IsNothing(tvSelectedGeometry.SelectedNode.Parent.Parent) Then
                    ' We are in root node, so have to pass polyline to FillSelectedGeometryInTreeview
                    FillSelectedGeometryInTreeview(tvSelectedGeometry.SelectedNode.Parent.Tag.Item(1))
                ElseIf tvSelectedGeometry.SelectedNode.Parent.Parent.Tag.Type = "GeometryCollection" Then
                    ' Replace the polyline collection with the polyline object in the
                    ' enclosing geometry collection
                    tvSelectedGeometry.SelectedNode.Parent.Parent.Tag.Add(tvSelectedGeometry.SelectedNode.Parent.Tag.Item(1), _
                                                                          tvSelectedGeometry.SelectedNode.Parent.Index + 1)
                    tvSelectedGeometry.SelectedNode.Parent.Parent.Tag.Remove(tvSelectedGeometry.SelectedNode.Parent.Index + 2)
                    ' The dialog is to be displayed for the enclosing geometry (collection).
                    FillSelectedGeometryInTreeview(tvSelectedGeometry.Nodes(0).Tag)
                End If
            Else
                tvSelectedGeometry.SelectedNode.Remove()
            End If

        End If

        ShowPreview()
        tvSelectedGeometry.EndUpdate()
        tvSelectedGeometry.ResumeLayout()
        SetButtonEnableStatus()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Puts the selected part on the clipboard list as its new current entry. A number property or
    ''' its value goes there as a root whose text is the number, with no children.
    ''' </summary>
    Private Sub cmnuCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuCopy.Click, btnCopy.Click
        tvGeometryClipboard.BeginUpdate()
        ResetClipboardNodeFormate(tnClipboardNode)
        With tvSelectedGeometry.SelectedNode
            If IsNothing(.Tag) Then
                tnClipboardNode = tvGeometryClipboard.Nodes.Add(If(.Nodes.Count = 0, .Text, .FirstNode.Text))
            Else
                CopyTagdataAndFillInClipboardTreeview(.Tag)
            End If
        End With
        HighlightClipboardNode(tnClipboardNode)
        tvGeometryClipboard.SelectedNode = tnClipboardNode
        tnClipboardNode.Expand()
        tvGeometryClipboard.EndUpdate()
        SetButtonEnableStatus()
        ShowPreview()
    End Sub

    Private Sub cmnuCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuCut.Click, btnCut.Click
        ' Copy must run first, because the delete removes the node the copy reads.
        cmnuCopy_Click(sender, e)
        cmnuDelete_Click(sender, e)
    End Sub

    Private Sub cmnuPointUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuPointUp.Click, btnPointUp.Click
        If IsNothing(tvSelectedGeometry.SelectedNode) Then Exit Sub
        SwapNodes(tvSelectedGeometry.SelectedNode, tvSelectedGeometry.SelectedNode.PrevNode)
        tvSelectedGeometry.SelectedNode = tvSelectedGeometry.SelectedNode.PrevNode
    End Sub

    Private Sub cmnuPointDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuPointDown.Click, btnPointDown.Click
        If IsNothing(tvSelectedGeometry.SelectedNode) Then Exit Sub
        SwapNodes(tvSelectedGeometry.SelectedNode, tvSelectedGeometry.SelectedNode.NextNode)
        tvSelectedGeometry.SelectedNode = tvSelectedGeometry.SelectedNode.NextNode
    End Sub

End Class

''' <summary>
''' Lets a With block on a tree node hand the node itself on.
''' </summary>
Module TreeNodeExtensions

    <Extension()> _
    Friend Function Self(ByVal Node As TreeNode) As TreeNode
        Return Node
    End Function

End Module

