Imports Intergraph.GeoMedia.PClient
Imports Intergraph.GeoMedia.PView
Imports Intergraph.GeoMedia.PBasic
Imports Intergraph.GeoMedia
Imports System.Windows.Forms
Imports System.Xml.XPath

Partial Friend Class frmGeometryEditor
    Inherits System.Windows.Forms.Form

#Region "Procedure Definitions"

    ''' <summary>
    ''' Reverses the direction of polylines, polygons, lines, arcs and composite polylines or
    ''' polygons in place. Any other geometry type is left unchanged.
    ''' </summary>
    Private Sub ReverseGeometryDirection(ByRef GeometryObject As Object)
        'Reverse the order of Geometry Object points or, if Geometry object contains geometry objects of the same type
        'revserse the order of these geometry objects

        If GeometryObject.Type = "PolylineGeometry" Or _
           GeometryObject.Type = "PolygonGeometry" Then
            ' Each pass copies point 1 into a new Point and then removes point 1, so the index
            ' never advances. The For bound is read once, so the loop still runs the original
            ' point count. For example, A,B,C is emptied into the collection as A,B,C and then
            ' re-added as C,B,A.
            Dim colTmp As New Collection
            Dim i As Integer
            'Add points form geoemtry to collection
            For i = 1 To GeometryObject.Points.Count
                'Create new point objects
                Dim objTempPoint As point = objGeoApp.CreateService("GeoMedia.Point")
                'Copy point properties geometry to new point
                objTempPoint.X = GeometryObject.Points.Item(1).X
                objTempPoint.Y = GeometryObject.Points.Item(1).Y
                objTempPoint.Z = GeometryObject.Points.Item(1).Z
                'Add point to collection
                colTmp.Add(objTempPoint)
                'Remove point from geometry
                GeometryObject.Points.Remove(1)
                'Release point
                objTempPoint = Nothing
            Next
            'Add points from collection in reverse order
            For i = colTmp.Count To 1 Step -1
                GeometryObject.Points.Add(colTmp.Item(i))
            Next
            colTmp = Nothing
        ElseIf GeometryObject.Type = "LineGeometry" Or _
                GeometryObject.Type = "ArcGeometry" Then
            'Store Geometryobject start point in temporary point
            Dim TempPoint As point = objGeoApp.CreateService("GeoMedia.Point")
            ' The start coordinates are copied into a new point before Start is overwritten with
            ' End, so End can still receive the old start values.
            TempPoint.X = GeometryObject.Start.X
            TempPoint.Y = GeometryObject.Start.Y
            TempPoint.Z = GeometryObject.Start.Z
            'Exchange start and end point of Geometry object
            GeometryObject.Start = GeometryObject.End
            GeometryObject.End = TempPoint
            'Invert normal vector
            If GeometryObject.Type = "ArcGeometry" Then
                'For Arc reverse the normal does not really make sense,
                'but we will do it for completness sake.
                GeometryObject.Normal.K = -1 * GeometryObject.Normal.K
            End If
        ElseIf GeometryObject.Type = "CompositePolylineGeometry" Or _
                GeometryObject.Type = "CompositePolygonGeometry" Then
            Dim i As Integer
            ' Each member is reversed first and then the member order is reversed, so the whole
            ' composite runs from its last end back to its first start.
            For i = 1 To GeometryObject.Count
                ReverseGeometryDirection(GeometryObject.Item(i))
            Next
            Dim colTmp As New Collection
            For i = 1 To GeometryObject.Count
                ' Item(1) is always taken because the previous member was just removed. The For
                ' bound is fixed at the original member count.
                colTmp.Add(GeometryObject.Item(1))
                GeometryObject.Remove(1)
            Next
            For i = colTmp.Count To 1 Step -1
                GeometryObject.Add(colTmp.Item(i))
            Next
            colTmp = Nothing
        End If
    End Sub

    Private Sub HighlightClipboardNode(ByVal ClipboardNode As TreeNode)
        Dim childNode As TreeNode
        'Check of instance is set in current ClipboardNode
        If Not IsNothing(ClipboardNode) Then
            'Highlight current ClipboardNode (Set foreground to black)
            ClipboardNode.ForeColor = Color.Black
            'Loop through all childnotes (recursively)
            For Each childNode In ClipboardNode.Nodes
                HighlightClipboardNode(childNode)
            Next
        End If
    End Sub

    Private Sub ResetClipboardNodeFormate(ByVal ClipboardNode As TreeNode)
        Dim childNode As TreeNode
        'Check of instance is set in current ClipboardNode
        If Not IsNothing(ClipboardNode) Then
            ' The node must still belong to a TreeView, because its color is taken from that
            ' TreeView.
            ClipboardNode.ForeColor = ClipboardNode.TreeView.ForeColor
            'Loop through all childnotes (recursively)
            For Each childNode In ClipboardNode.Nodes
                ResetClipboardNodeFormate(childNode)
            Next
        End If
    End Sub

#End Region

#Region "Event Procedures"

    Private Sub cmContextMenuClipboardlist_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmContextMenuClipboardlist.Opening
        If tvGeometryClipboard.Nodes.Count = 0 Then
            cmnuSelectClipboardItem.Enabled = False
            cmnuDeleteClipboardItem.Enabled = False
            cmnuDeleteAllClipboardItem.Enabled = False
            cmnuOpenGeoJSONEditor.Enabled = False
            cmnuOpenWKTEditor.Enabled = False
        Else
            cmnuDeleteAllClipboardItem.Enabled = tvGeometryClipboard.Nodes.Count > 0
            If IsNothing(tvGeometryClipboard.SelectedNode) Then
                cmnuSelectClipboardItem.Enabled = False
                cmnuDeleteClipboardItem.Enabled = False
                cmnuOpenGeoJSONEditor.Enabled = False
                cmnuOpenWKTEditor.Enabled = False
            Else
                ' Only top-level nodes can be chosen. A node whose color still equals the
                ' TreeView's color is not yet the current item.
                cmnuSelectClipboardItem.Enabled = IsNothing(tvGeometryClipboard.SelectedNode.Parent) AndAlso _
                                                  tvGeometryClipboard.SelectedNode.ForeColor = tvGeometryClipboard.ForeColor
                cmnuDeleteClipboardItem.Enabled = IsNothing(tvGeometryClipboard.SelectedNode.Parent)
                ' The editors open only for the current top-level item, and only when its Tag is a
                ' geometry rather than a Vector, Points or point value.
                cmnuOpenGeoJSONEditor.Enabled = IsNothing(tvGeometryClipboard.SelectedNode.Parent) AndAlso _
                                         Not (IsNothing(tnClipboardNode)) AndAlso _
                                         Not (IsNothing(tnClipboardNode.Tag)) AndAlso _
                                         tvGeometryClipboard.SelectedNode.ForeColor <> tvGeometryClipboard.ForeColor AndAlso _
                                         Not TypeOf tnClipboardNode.Tag Is Vector AndAlso _
                                         Not TypeOf tnClipboardNode.Tag Is Points AndAlso _
                                         Not TypeOf tnClipboardNode.Tag Is point
                cmnuOpenWKTEditor.Enabled = cmnuOpenGeoJSONEditor.Enabled
            End If
        End If
    End Sub

    ''' <summary>
    ''' The old current item is reset before being replaced. Nothing is reset when no item was
    ''' current.
    ''' </summary>
    Private Sub cmnuSelectClipboardItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuSelectClipboardItem.Click, btnSelectClipboardItem.Click
        'Update formating of current select item and treeview objects
        ResetClipboardNodeFormate(tnClipboardNode)
        tnClipboardNode = tvGeometryClipboard.SelectedNode
        HighlightClipboardNode(tnClipboardNode)
        tvGeometryClipboard.SelectedNode = tnClipboardNode
        'Expand tree node
        tnClipboardNode.Expand()
        'Update buttons status and clipboard preview
        SetButtonEnableStatus()
        ShowPreview()
    End Sub

    Private Sub cmnuDeleteClipboardItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuDeleteClipboardItem.Click, btnDeleteClipboardItem.Click
        'Remove selected node from clipboard treeview
        If Not IsNothing(tvGeometryClipboard.SelectedNode) Then
            'First go up the tree to find root node.
            Do Until IsNothing(tvGeometryClipboard.SelectedNode.Parent)
                tvGeometryClipboard.SelectedNode = tvGeometryClipboard.SelectedNode.Parent
            Loop
            'Check in current root node is known as the selected geometry object
            If tvGeometryClipboard.SelectedNode.ForeColor = Color.Black Then
                tnClipboardNode = Nothing
            End If
            'Try to goto next or previous treenode, when found make that treeobject current.
            Dim tnDeleteNode As TreeNode = tvGeometryClipboard.SelectedNode
            ' Selection moves to a neighbour before the removal. If there is no neighbour, the
            ' tree becomes empty.
            If Not IsNothing(tnDeleteNode.NextNode) Then
                tvGeometryClipboard.SelectedNode = tnDeleteNode.NextNode
            ElseIf Not IsNothing(tnDeleteNode.PrevNode) Then
                tvGeometryClipboard.SelectedNode = tnDeleteNode.PrevNode
            End If
            tnDeleteNode.Remove()
            'Update buttons status and clipboard preview
            SetButtonEnableStatus()
            ShowPreview()
        End If
    End Sub

    Private Sub cmnuDeleteAllClipboardItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuDeleteAllClipboardItem.Click, btnDeleteAllClipboardItem.Click
        'Ask end-user before removing anything from the clipboard treeview
        If MsgBox(My.Resources.frmGeometryEditorStrings.msgDeleteAllItems, MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, My.Resources.frmGeometryEditorStrings.tleDeleteAllItems) = vbYes Then
            ' The current-item reference is cleared together with the nodes, so it never points at
            ' a removed node.
            tnClipboardNode = Nothing
            tvGeometryClipboard.Nodes.Clear()
            'Update buttons status and clipboard preview
            SetButtonEnableStatus()
            ShowPreview()
        End If
    End Sub

    Private Sub cmnuOpenGeoJSONEditor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuOpenGeoJSONEditor.Click, btnOpenGeoJSONEditor.Click
        Dim KeepSelectedGeometry As Boolean
        Dim frmGeoJSONEditor As frmWKTGeoJSONEditor
        Dim GeometryStorageService As GeometryStorageService
        Dim PercisionFactor As Integer
        Dim GeometryStorage As Object
        Try
            'Get status of ModifierKeys (to check if shift and control keys are pressed, which would set KeepSelectedGeometry to true)
            KeepSelectedGeometry = ((Control.ModifierKeys And Keys.Shift) <> 0) And ((Control.ModifierKeys And Keys.Control) <> 0)
            'Read GeometryPercisionFactor
            With objGeoApp.Document.CoordSystemsMgr.CoordSystem
                ' Each storage type reads its own precision setting. Any other value leaves
                ' PercisionFactor at 0.
                Select Case .BaseStorageType
                    Case 0
                        PercisionFactor = .RefSpaceMgr.UnitFormatSpec.ProjPrec
                    Case 1
                        PercisionFactor = .RefSpaceMgr.UnitFormatSpec.GeogPrec
                    Case 2
                        PercisionFactor = .RefSpaceMgr.UnitFormatSpec.GeocPrec
                End Select
            End With
            Me.Cursor = Cursors.WaitCursor
            'set return parameters to Nothing
            GeometryStorage = Nothing
            'Convert from Geometry to geometry storage format
            GeometryStorageService = New Intergraph.GeoMedia.PClient.GeometryStorageServiceClass
            ' The GeoJSON path converts the geometry to storage format first. The WKT path passes
            ' the Tag directly. Any failure here, including a missing current item, ends in the
            ' message box in the catch block.
            GeometryStorageService.GeometryToStorage(tnClipboardNode.Tag, GeometryStorage)
            GeometryStorageService = Nothing
            'Create new GeoJSON editor instance
            frmGeoJSONEditor = New frmWKTGeoJSONEditor
            'Write GeoJSON string of the geometry to the GeoJSON editor
            frmGeoJSONEditor.txtGeometryString.Text = GM2GeoJSON2GM.Geometry2GeojsonObject(GeometryStorage, _
                                                                                        PercisionFactor, _
                                                                                        KeepSelectedGeometry)
            'Set GeoJSON editor text and show editor
            frmGeoJSONEditor.Text = My.Resources.frmGeometryEditorStrings.tleGeojsonEditor
            ' The default cursor is restored before the modal editor opens, so the wait cursor is
            ' not shown while the user edits.
            Me.Cursor = Cursors.Default
            ShowEditor(frmGeoJSONEditor)
            'Release GeoJSON editor instance
            frmGeoJSONEditor.Dispose()
        Catch ex As System.Exception
            ' The cursor is reset here too, because the exception may have occurred while the wait
            ' cursor was showing.
            Me.Cursor = Cursors.Default
            If Not IsNothing(frmGeoJSONEditor) Then frmGeoJSONEditor.Dispose()
            MsgBox(My.Resources.frmGeometryEditorStrings.msgGeometryError & ControlChars.NewLine & ex.Message, MsgBoxStyle.Critical, My.Resources.frmGeometryEditorStrings.tleGeometryError)
        End Try

    End Sub

    Private Sub cmnuOpenWKTEditor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOpenWKTEditor.Click, cmnuOpenWKTEditor.Click
        Dim KeepSelectedGeometry As Boolean
        Dim frmWKTEditor As frmWKTGeoJSONEditor
        Dim PercisionFactor As Integer
        Try
            'Get status of ModifierKeys (to check if shift and control keys are pressed, which would set KeepSelectedGeometry to true)
            KeepSelectedGeometry = ((Control.ModifierKeys And Keys.Shift) <> 0) And ((Control.ModifierKeys And Keys.Control) <> 0)
            'Read GeometryPercisionFactor
            With objGeoApp.Document.CoordSystemsMgr.CoordSystem
                Select Case .BaseStorageType
                    Case 0
                        PercisionFactor = .RefSpaceMgr.UnitFormatSpec.ProjPrec
                    Case 1
                        PercisionFactor = .RefSpaceMgr.UnitFormatSpec.GeogPrec
                    Case 2
                        PercisionFactor = .RefSpaceMgr.UnitFormatSpec.GeocPrec
                End Select
            End With
            'Create new WKT Editor instance
            Me.Cursor = Cursors.WaitCursor
            frmWKTEditor = New frmWKTGeoJSONEditor
            'Write WKT string of the geometry to the WKT editor
            frmWKTEditor.txtGeometryString.Text = GM2WKT2GM.Geometry2WKT(tnClipboardNode.Tag, _
                                                                        PercisionFactor, _
                                                                        KeepSelectedGeometry)
            'Set WKT editor text and show editor
            frmWKTEditor.Text = My.Resources.frmGeometryEditorStrings.tleWKTEditor
            Me.Cursor = Cursors.Default
            ShowEditor(frmWKTEditor)
            'Release WKT editor instance
            frmWKTEditor.Dispose()
        Catch ex As System.Exception
            ' The cursor is reset here too, because the exception may have occurred while the wait
            ' cursor was showing.
            Me.Cursor = Cursors.Default
            If Not IsNothing(frmWKTEditor) Then frmWKTEditor.Dispose()
            MsgBox(My.Resources.frmGeometryEditorStrings.msgGeometryError & ControlChars.NewLine & ex.Message, MsgBoxStyle.Critical, My.Resources.frmGeometryEditorStrings.tleGeometryError)
        End Try
    End Sub

#End Region

#Region "Procedures"

    ''' <summary>
    ''' Edits are applied only when the dialog returns OK. Cancel leaves the clipboard and the
    ''' current item unchanged.
    ''' </summary>
    Private Sub ShowEditor(ByVal frmEditor As frmWKTGeoJSONEditor)
        If frmEditor.ShowDialog() = Windows.Forms.DialogResult.OK Then
            'If dialog result is OK change cursor to wait cursor
            Me.Cursor = Cursors.WaitCursor
            ' These calls must be matched by the EndUpdate and ResumeLayout calls below.
            tvGeometryClipboard.SuspendLayout()
            tvGeometryClipboard.BeginUpdate()
            'If dialog result is OK clear current selected node in the Clipboard Table
            ResetClipboardNodeFormate(tnClipboardNode)
            'Copy set Clipboard instance from where the geometry object was sent to the WKT/GeoJSON editor
            CopyTagdataAndFillInClipboardTreeview(frmEditor.EditedGeometryObject)
            'Set current selected object to individual object created while sending object from existing
            'complex geometry object to the editor
            HighlightClipboardNode(tnClipboardNode)
            ' The current item is highlighted, selected and expanded after the edited geometry is
            ' written back.
            tvGeometryClipboard.SelectedNode = tnClipboardNode
            'Expand tree node
            tnClipboardNode.Expand()
            'Redraw clipboard preview
            ShowPreview()
            'Switch off redraw option in the Clipboard table and restore original cursor
            tvGeometryClipboard.EndUpdate()
            tvGeometryClipboard.ResumeLayout()
            Me.Cursor = Cursors.Default
        End If
    End Sub

#End Region

End Class
