Partial Friend Class frmGeometryEditor
    Inherits System.Windows.Forms.Form

#Region " Events "

    '''<summary>
    '''Handles the user input before the text box is activated
    '''Only the Feature Attribute nodes (e.g. X, Y) can be modified (not the category or geometry type)
    '''</summary>
    ''' <remarks></remarks>
    Private Sub tvSelectedGeometry_BeforeLabelEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tvSelectedGeometry.BeforeLabelEdit

        ' Only leaf nodes (the values such as X or Y) may be edited, and not when the grandparent
        ' is marked " (readonly)". OrElse and AndAlso short-circuit, so Text is read only on a
        ' non-null node and Parent.Parent only on a leaf.
        e.CancelEdit = (IsNothing(e.Node)) OrElse (e.Node.Text = cNoGeometryLabel) OrElse Not (e.Node.Nodes.Count = 0 AndAlso Not e.Node.Parent.Parent.Text Like "* (readonly)*")

    End Sub

    '''<summary>
    '''Handles the f2 key press
    '''</summary>
    ''' <remarks></remarks>
    Private Sub tvSelectedGeometry_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvSelectedGeometry.KeyDown

        ' F2 starts editing only when the tree allows label editing, since BeginEdit throws
        ' otherwise. BeforeLabelEdit still decides whether the node may change.
        If e.KeyCode = Keys.F2 Then
            If Not IsNothing(tvSelectedGeometry.SelectedNode) Then
                If tvSelectedGeometry.LabelEdit = True Then
                    tvSelectedGeometry.SelectedNode.BeginEdit()
                End If
            End If
        End If

    End Sub

    '''<summary>
    '''Handles the user input after label edit
    '''Only certain values that are valid can be used and the property gets set according to the user input
    '''</summary>
    ''' <remarks></remarks>
    Private Sub tvSelectedGeometry_AfterLabelEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tvSelectedGeometry.AfterLabelEdit

        ' Check for empty strings or invalid user input into numeric field
        If IsNothing(e.Label) Then

            ' Cancel the attempt to change the text of the label.
            e.CancelEdit = True

        ElseIf e.Node.Parent.Text <> "Text" And Not IsNumeric(e.Label) Then

            ' Cancel the attempt to change the text of the label.
            e.CancelEdit = True

            ' The edit is cancelled before the message is shown, so the node keeps its previous
            ' value.
            MsgBox(My.Resources.frmGeometryEditorStrings.msgInvalidInput, MsgBoxStyle.Critical, My.Resources.frmGeometryEditorStrings.tleInvalidInput)

        Else
            ' The parent node's text is the property name, and the grandparent's Tag is the object
            ' to update. The tree layout must keep this value, property, object nesting for the
            ' late-bound call below.
            Dim strProperty As String = e.Node.Parent.Text
            'MSOFCE property list has different names for same properties 
            strProperty = Replace(strProperty, cPropertyLabelRotation, "Rotation")
            ' Any failure from the late-bound setter, such as an unknown property or a rejected
            ' value, cancels the edit so the label never shows a value the object didn't take. The
            ' preview is redrawn only after a successful set.
            Try
                'set value
                CallByName(e.Node.Parent.Parent.Tag, strProperty, CallType.Let, e.Label)

                'Showpreview
                ShowPreview()
            Catch ex As Exception
                ' Cancel the attempt to change the text of the label.
                e.CancelEdit = True
            End Try
        End If

    End Sub

    '''<summary>
    '''Handles the selection of the empty text node in the clipboard list in the before select event (sent before AfterSelect event
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub tvGeometryClipboard_BeforeSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvGeometryClipboard.BeforeSelect

        'prevent setting the (leer) sub item as active entry
        'and triggering unintentional selection events that allow the geometry to be set to nothing
        If e.Node.Text = "" Then
            ' Empty-text nodes are placeholders under clipboard entries. Blocking their selection
            ' keeps AfterSelect from treating them as an entry and setting the geometry to
            ' nothing.
            e.Cancel = True
        End If

    End Sub

    '''<summary>
    '''Confirms whether the clipboard name can be edited or not (only main node; not in readonly node and nodes without subnodes)
    '''</summary>
    ''' <remarks></remarks>
    Private Sub tvGeometryClipboard_BeforeLabelEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tvGeometryClipboard.BeforeLabelEdit

        'ENH 1.0.2 cancel changes on read only clipboard entries (e.g. geometry properties)
        e.CancelEdit = Not IsNothing(e.Node.Parent)

    End Sub

#End Region

End Class
