' Runs the geometry editor window for one selected feature record: ReadObjectInformation positions
' the record, finds its geometry field and subtype, and fills tvSelectedGeometry, whose root
' node's Tag holds the geometry object. btnSave_Click writes that root geometry back into the same
' field. The field name, read-only flag, subtype and record object are kept in form-level fields
' that Save relies on. Geometry is converted to and from the stored BLOB through a storage service
' that is created and released on each call. Closing the window only hides it, so the same
' instance is reused for the next feature.
Option Explicit On

Imports Intergraph.GeoMedia.PClient
Imports System.Diagnostics

Partial Friend Class frmGeometryEditor
    Inherits System.Windows.Forms.Form

    Private Sub tvGeometryClipboard_AfterLabelEdit(ByVal sender As Object, ByVal e As NodeLabelEditEventArgs) Handles tvGeometryClipboard.AfterLabelEdit
        'Disable editing of nodes without childnodes and parent that are not Double.
        If tvGeometryClipboard.SelectedNode.Nodes.Count = 0 And Not IsNothing(tvGeometryClipboard.SelectedNode.Parent) Then
            e.CancelEdit = True
            Exit Sub
        End If
        'Set rules for numeric nodes without child nodes.
        If tvGeometryClipboard.SelectedNode.Nodes.Count = 0 Then
            ' A Nothing label means the edit ended without a change, so it is accepted. Any other
            ' text must be numeric, e.g. "12.5" passes and "abc" is refused with a message.
            If IsNumeric(e.Label) = False And Not IsNothing(e.Label) Then
                MsgBox(My.Resources.frmGeometryEditorStrings.msgInvalidInput, MsgBoxStyle.Critical, My.Resources.frmGeometryEditorStrings.tleInvalidInput)
                e.CancelEdit = True
            End If
            Exit Sub
        End If
        'Set rules for Parent node (note. Parent node is always nothing)
        If IsNothing(tvGeometryClipboard.SelectedNode.Parent) Then
            ' VB compares Nothing as equal to "", so both an emptied label and an unchanged one
            ' cancel the edit and keep the old text.
            e.CancelEdit = e.Label = ""
            Exit Sub
        End If
    End Sub

    'F2 to initiate Editing
    Private Sub tvGeometryClipboard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvGeometryClipboard.KeyDown
        ' F2 starts label editing, but it only succeeds while the tree's LabelEdit is on, which
        ' ConfigureFormLayout turns off for read-only geometry.
        If e.KeyCode = Keys.F2 Then
            If Not IsNothing(tvGeometryClipboard.SelectedNode) Then
                tvGeometryClipboard.SelectedNode.BeginEdit()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Both trees share this handler; sender is late-bound, so it must be a TreeView that offers
    ''' GetNodeAt and SelectedNode.
    ''' </summary>
    Private Sub tv_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles tvSelectedGeometry.MouseClick, tvGeometryClipboard.MouseClick
        'Altering node selection using right Mouse Button.
        Dim nodCurrentNode As TreeNode
        If e.Button = MouseButtons.Right Then
            nodCurrentNode = sender.GetNodeAt(e.Location)
            'Modify selection according to node.
            If Not IsNothing(nodCurrentNode) Then
                ' Code that reads SelectedNode after a right-click then works on the clicked node,
                ' not on the one selected before. A click on empty space leaves the selection as
                ' it was.
                sender.SelectedNode = nodCurrentNode
            End If
        End If
    End Sub

    Private Sub frmGeometryEditor_Load(ByVal sender As Object, ByVal e As _
        System.EventArgs) Handles MyBase.Load
        'set Tooltips
        ToolTips.SetToolTip(Me.btnPreviewColorSelectObject, My.Resources.frmGeometryEditorStrings.ttpPreviewColor)
        ToolTips.SetToolTip(Me.btnPreviewColorClipboard, My.Resources.frmGeometryEditorStrings.ttpPreviewColorClipboard)
        ToolTips.SetToolTip(Me.chkShowSelectedGeometry, My.Resources.frmGeometryEditorStrings.ttpPreviewOnOff)
        ToolTips.SetToolTip(Me.chkShowClipboardGeometry, My.Resources.frmGeometryEditorStrings.ttpPreviewClipboardOnOff)
        ToolTips.SetToolTip(Me.lblGeometryFieldname, My.Resources.frmGeometryEditorStrings.ttpGeometryFieldname)
        ToolTips.SetToolTip(Me.btnSave, My.Resources.frmGeometryEditorStrings.ttpSave)
        ToolTips.SetToolTip(Me.btnCopy, My.Resources.frmGeometryEditorStrings.ttpCopy)
        ToolTips.SetToolTip(Me.btnCut, My.Resources.frmGeometryEditorStrings.ttpCut)
        ToolTips.SetToolTip(Me.btnInsertBefore, My.Resources.frmGeometryEditorStrings.ttpInsertBefore)
        ToolTips.SetToolTip(Me.btnReplace, My.Resources.frmGeometryEditorStrings.ttpReplace)
        ToolTips.SetToolTip(Me.btnDelete, My.Resources.frmGeometryEditorStrings.ttpDelete)
        ToolTips.SetToolTip(Me.btnPointUp, My.Resources.frmGeometryEditorStrings.ttpUp)
        ToolTips.SetToolTip(Me.btnPointDown, My.Resources.frmGeometryEditorStrings.ttpDown)
        ToolTips.SetToolTip(Me.btnReverse, My.Resources.frmGeometryEditorStrings.ttpReverse)
        ToolTips.SetToolTip(Me.btnSelectClipboardItem, My.Resources.frmGeometryEditorStrings.ttpSelectClipboartItem)
        ToolTips.SetToolTip(Me.btnDeleteClipboardItem, My.Resources.frmGeometryEditorStrings.ttpDeleteClipboartItem)
        ToolTips.SetToolTip(Me.btnDeleteAllClipboardItem, My.Resources.frmGeometryEditorStrings.ttpDeleteAllClipboartItems)
        ToolTips.SetToolTip(Me.btnOpenGeoJSONEditor, My.Resources.frmGeometryEditorStrings.ttpOpenGeojsonEditor)
        ToolTips.SetToolTip(Me.btnOpenWKTEditor, My.Resources.frmGeometryEditorStrings.ttpOpenWKTEditor)
        ToolTips.SetToolTip(Me.picInfo, My.Resources.frmGeometryEditorStrings.ttpInfo)
        ToolTips.SetToolTip(Me.picManual, My.Resources.frmGeometryEditorStrings.ttpManual)
        ToolTips.SetToolTip(Me.btnOptions, My.Resources.frmGeometryEditorStrings.ttpOptions)
        ToolTips.SetToolTip(Me.btnCancel, My.Resources.frmGeometryEditorStrings.ttpCancel)
        'Start Geometryeditor at fixed Position
        StartPosition = System.Windows.Forms.FormStartPosition.Manual
        ' Runs after all tooltips are set, as the last step of loading the form.
        DefinePreviewStyles()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim objError As Exception
        Try
            ' Edit must come before the value is assigned and Update after it; the new value is
            ' only stored in the record when Update runs.
            objSelectedRecordObject.Recordset.Edit()
            ' The root node's Tag is the whole geometry object shown in the tree, and it is turned
            ' back into the storage BLOB before being written.
            objSelectedRecordObject.Recordset.GFields(strGeometryfieldname).Value = GetBLOBFromGeometry(tvSelectedGeometry.Nodes(0).Tag)
            objSelectedRecordObject.Recordset.Update()

            'Hide Geometryeditor
            Me.Hide()
            'Refresh view
            PostMessage(objGeoApp.AppMainhWnd, WM_COMMAND, &H9C88&, 0&)
        Catch objError
            ' If any step fails, the form stays visible, so the user can retry or cancel.
            MsgBox(My.Resources.frmGeometryEditorStrings.msgSaveError, MsgBoxStyle.Critical, My.Resources.frmGeometryEditorStrings.tleSaveError)
        End Try
    End Sub

    Private Sub StatusBarLabelZenvitec_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatusBarLabelZenvitec.Click
        Dim frmInfoDialog As New frmInfo()
        frmInfoDialog.ShowDialog()
        ' The dialog is modal, so Dispose runs only after the user closes it.
        frmInfoDialog.Dispose()
    End Sub
    'Motion on Linklabel
    Private Sub StatusBarLabelZenvitec_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatusBarLabelZenvitec.MouseEnter, StatusBarLabelZenvitec.MouseHover
        ' Hover shows the link colour, and MouseLeave resets it to the normal text colour.
        StatusBarLabelZenvitec.ForeColor = StatusBarLabelZenvitec.LinkColor
    End Sub
    Private Sub StatusBarLabelZenvitec_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatusBarLabelZenvitec.MouseLeave
        StatusBarLabelZenvitec.ForeColor = SystemColors.ControlText
    End Sub
    ''' <summary>
    ''' The click handler ignores its arguments, so passing Nothing is enough to reuse it.
    ''' </summary>
    Private Sub picInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picInfo.Click
        'execute event Statusbar-Click
        StatusBarLabelZenvitec_Click(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' The path is quoted so that folders with spaces are passed to Process.Start as one file name.
    ''' </summary>
    Private Sub picManual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picManual.Click
        'open Manual
        Process.Start("""" & My.Application.Info.DirectoryPath & "\" & My.Resources.frmGeometryEditorStrings.strManualFilenname & """")
    End Sub
    ''' <summary>
    ''' Only hides the window. Any unsaved changes in the tree stay until the next
    ''' ReadObjectInformation fills it again.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Hide()
    End Sub


    ''' <summary>
    ''' Cancelling the close keeps this form instance alive so that it can be shown again later.
    ''' </summary>
    Private Sub frmGeometryEditor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        'Hide window instead of closing
        e.Cancel = True
        Me.Hide()

        'Clear DigitizeService on FormClosing, if started on ExtensionClicked
        If Not IsNothing(objPreviewService) Then
            ' Geometries are removed and the MapView is detached before the service object is
            ' released.
            If Not IsNothing(objPreviewService.MapView) Then
                objPreviewService.RemoveAllGeometries()
                objPreviewService.MapView = Nothing
            End If
            ' Releasing the COM wrapper and then forcing a collection with pending finalizers
            ' frees the service at once instead of at some later garbage collection.
            If System.Runtime.InteropServices.Marshal.IsComObject(objPreviewService) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objPreviewService)
            objPreviewService = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End If
    End Sub


    ''' <summary>
    ''' Returns Nothing when no geometry field or no known subtype is found; callers can use that to
    ''' skip showing the editor.
    ''' </summary>
    Friend Function ReadObjectInformation(ByVal SelectedObject As Object) As Object
        Dim objQueriedGeometry As Object
        With SelectedObject
            'Get Current record if not Record Object available
            If .Type <> "RecordsetObject" Then
                .Recordset.Bookmark = .Bookmark
            Else
                .Recordset.MoveFirst()
            End If
        End With
        'Find Geometryfiedname
        strGeometryfieldname = GetGeometryfieldname(SelectedObject)
        ' An empty name means every lookup failed and the user has already seen a message, so the
        ' stored record is cleared.
        If strGeometryfieldname = "" Then
            objSelectedRecordObject = Nothing
            Exit Function
        End If
        'check EditPolicy
        bolGeometryIsReadonly = Not SelectedObject.Recordset.GFields(strGeometryfieldname).DataUpdatable
        'Get geometry from storage
        objQueriedGeometry = GetGeometryFromBLOB(SelectedObject.Recordset.GFields(strGeometryfieldname).Value)
        'Get Geometry Type from BLOB or by geometry object
        intGeometrySubtype = GetGeometrySubtype(SelectedObject.Recordset, strGeometryfieldname, objQueriedGeometry)
        ' Unknown subtype means the geometry cannot be handled; GetGeometryTypeFromCurrentRecord
        ' may already have warned the user.
        If intGeometrySubtype = gmgstGeometrySubtype.unknown Then
            objSelectedRecordObject = Nothing
            Exit Function
        End If
        ' The tree is filled before the layout is set, and the record object is stored last, so
        ' Save only ever sees a record that passed every check.
        FillSelectedGeometryInTreeview(objQueriedGeometry)
        'Show only needed GUI Elements
        ConfigureFormLayout(strGeometryfieldname, intGeometrySubtype, bolGeometryIsReadonly)
        'Return current object
        objSelectedRecordObject = SelectedObject
        Return objSelectedRecordObject
    End Function

    ''' <summary>
    ''' Shows the geometry field's name, marked where the geometry is read-only; only where it is not
    ''' can the tree's labels be edited and Save be pressed.
    ''' </summary>
    Private Sub ConfigureFormLayout(ByVal Geometryfieldname As String, ByVal GeometrySubtype As gmgstGeometrySubtype, ByVal GeometryIsReadonly As Boolean)
        lblGeometryFieldname.Text = Geometryfieldname & If(GeometryIsReadonly, cPropertyLabelReadOnlySuffix, "")
        tvSelectedGeometry.LabelEdit = Not GeometryIsReadonly
        btnSave.Enabled = Not GeometryIsReadonly
        ' Runs after LabelEdit and the Save button have been set from the read-only flag.
        SetButtonEnableStatus()
    End Sub

    ''' <summary>
    ''' Tries three sources in order and stops at the first non-empty name: the object's own
    ''' GeometryFieldName, the recordset's extended property PrimaryGeometryFieldName, then the
    ''' first GField whose Type is 32 or 33.
    ''' </summary>
    Private Function GetGeometryfieldname(ByVal SelectedRecordObject As Object) As String
        Dim strResolvedGeometryfieldname As String
        Dim objExtendedPropertySet As Object
        Dim objGfield As Object

        strResolvedGeometryfieldname = ""
        'try to get primary geometryfield of record set
        If SelectedRecordObject.Type = "GeometryObject" Or SelectedRecordObject.Type = "RecordsetObject" Then
            ' Only these two object types are asked directly; any other type goes straight to the
            ' fallbacks below.
            strResolvedGeometryfieldname = SelectedRecordObject.GeometryFieldName
        End If

        If strResolvedGeometryfieldname = "" Then
            Try
                'Check for ExtendedPropertySet
                objExtendedPropertySet = SelectedRecordObject.Recordset.GetExtension("ExtendedPropertySet")
                strResolvedGeometryfieldname = objExtendedPropertySet.GetValue("PrimaryGeometryFieldName")
            Catch objError As Exception
                strResolvedGeometryfieldname = ""
            End Try
        End If


        If strResolvedGeometryfieldname = "" Then
            ' Enumerate Gfields and Return first Geometryfield
            For Each objGfield In SelectedRecordObject.Recordset.GFields
                If objGfield.Type = 32 Or objGfield.Type = 33 Then
                    strResolvedGeometryfieldname = objGfield.Name
                    Exit For
                End If
            Next
        End If

        If strResolvedGeometryfieldname = "" Then
            ' Returns "" after the message; ReadObjectInformation treats that as failure.
            MsgBox(My.Resources.frmGeometryEditorStrings.msgNoGeomField, MsgBoxStyle.Critical, My.Resources.frmGeometryEditorStrings.tleNoGeomField)
        End If

        Return strResolvedGeometryfieldname

    End Function


    ''' <summary>
    ''' A DBNull or Nothing BLOB gives Nothing and the service is not called; in every case the
    ''' service is released before the call returns.
    ''' </summary>
    Private Function GetGeometryFromBLOB(ByVal GeometryBLOB As Object) As Object
        Dim objGeometryStorageService As GeometryStorageService = objGeoApp.CreateService("GeoMedia.GeometryStorageService")
        Dim objGeometryObject As Object = Nothing

        If IsDBNull(GeometryBLOB) Or IsNothing(GeometryBLOB) Then
            objGeometryObject = Nothing
        Else
            'Convert BLOB to Geometry.
            objGeometryStorageService.StorageToGeometry(GeometryBLOB, objGeometryObject)
        End If

        If System.Runtime.InteropServices.Marshal.IsComObject(objGeometryStorageService) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objGeometryStorageService)
        objGeometryStorageService = Nothing
        GC.Collect()
        GC.WaitForPendingFinalizers()

        Return objGeometryObject

    End Function

    ''' <summary>
    ''' A Nothing geometry gives a Nothing BLOB, which Save would then write into the field.
    ''' </summary>
    Private Function GetBLOBFromGeometry(ByVal GeometryObject As Object) As Object
        Dim objGeometryStorageService As GeometryStorageService = objGeoApp.CreateService("GeoMedia.GeometryStorageService")
        Dim objGeometryBLOB As Object = Nothing

        If Not IsNothing(GeometryObject) Then
            'Convert Geometry to BLOB.
            objGeometryStorageService.GeometryToStorage(GeometryObject, objGeometryBLOB)
        End If

        If System.Runtime.InteropServices.Marshal.IsComObject(objGeometryStorageService) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objGeometryStorageService)
        objGeometryStorageService = Nothing
        GC.Collect()
        GC.WaitForPendingFinalizers()

        Return objGeometryBLOB

    End Function

    ''' <summary>
    ''' An independent copy, through a round trip through the storage format.
    ''' </summary>
    Private Function CloneGeometryObject(ByVal GeometryObject As Object) As Object
        ' Nothing in gives Nothing out, since both steps pass Nothing through.
        Return GetGeometryFromBLOB(GetBLOBFromGeometry(GeometryObject))
    End Function

    ''' <summary>
    ''' SelectedRecord is the recordset here. The subtype comes from the ExtendedPropertySet
    ''' GeometryType first, then from the GField SubType, and last from the geometry object itself.
    ''' </summary>
    Private Function GetGeometrySubtype(ByVal SelectedRecord As Object, ByVal Geometryfieldname As String, ByVal GeometryObject As Object) As gmgstGeometrySubtype
        Dim objExtendedPropertySet As Object
        Dim varGeometrySubtype As gmgstGeometrySubtype

        'First try to find GeometryType from PropertySet
        Try
            objExtendedPropertySet = SelectedRecord.GetExtension("ExtendedPropertySet")
            varGeometrySubtype = objExtendedPropertySet.GetValue("GeometryType")
        Catch objError As Exception
            ' Any failure to read the property set counts as unknown, so the next fallback is
            ' tried.
            varGeometrySubtype = gmgstGeometrySubtype.unknown
        End Try
        'Second try to find GeometryType by Gmgeometrysubtype from Gfield
        If varGeometrySubtype = gmgstGeometrySubtype.unknown Or varGeometrySubtype = 33 Then
            Try
                varGeometrySubtype = SelectedRecord.GFields(Geometryfieldname).SubType
            Catch objError As Exception
                varGeometrySubtype = gmgstGeometrySubtype.unknown
            End Try
        End If

        'Third try to find GeometryType by Geometry Object
        If varGeometrySubtype = gmgstGeometrySubtype.unknown Then
            ' Only reached when both sources of metadata failed, which is why the user sees a
            ' message from this path.
            varGeometrySubtype = GetGeometryTypeFromCurrentRecord(GeometryObject)
        End If

        Return varGeometrySubtype
    End Function


    ''' <summary>
    ''' Derives the subtype from the object's Type name. The user is told either that edits are
    ''' restricted or that no geometry information exists.
    ''' </summary>
    Private Function GetGeometryTypeFromCurrentRecord(ByVal GeometryObject As Object) As gmgstGeometrySubtype
        Dim varGeometrySubtype As gmgstGeometrySubtype

        If IsNothing(GeometryObject) Then
            varGeometrySubtype = gmgstGeometrySubtype.unknown
        Else
            'Check GeometrySubtype from Type language
            If GeometryObject.Type <> "GeometryCollection" Then
                ' For example, a polyline's Type maps to Line and a rectangle's to Area.
                varGeometrySubtype = GetGeometryTypeFromTextinformation(GeometryObject.Type)
            Else
                'Select Type of first Geometry,
                'check consistency of type for further geometries,
                'otherwise return Type Compound
                varGeometrySubtype = GeometryCollectionSubtype(GeometryObject)
            End If
        End If

        'Write Restriction and Information Messages
        If varGeometrySubtype <> gmgstGeometrySubtype.unknown Then
            MsgBox(My.Resources.frmGeometryEditorStrings.msgEditRestriction, MsgBoxStyle.Information, My.Resources.frmGeometryEditorStrings.tleEditRestriction)
        Else
            MsgBox(My.Resources.frmGeometryEditorStrings.msgNoGeomInfos, MsgBoxStyle.Exclamation, My.Resources.frmGeometryEditorStrings.tleNoGeomInfos)
        End If

        Return varGeometrySubtype

    End Function


    ''' <summary>
    ''' Item(1) is read before the loop, so the collection must have at least one member. Members
    ''' are indexed from 1 to Count.
    ''' </summary>
    Private Function GeometryCollectionSubtype(ByVal GeometryObject As Object) As gmgstGeometrySubtype
        Dim varGeometryCollectionSubtype As gmgstGeometrySubtype
        Dim i As Integer

        varGeometryCollectionSubtype = GetGeometryTypeFromTextinformation(GeometryObject.Item(1).Type)
        ' The loop begins at 1, so the first member is compared with itself and always matches.
        ' For example, Point and Point gives Point, while Point then Line gives Compound at the
        ' second member.
        For i = 1 To GeometryObject.Count
            If varGeometryCollectionSubtype <> GetGeometryTypeFromTextinformation(GeometryObject(i).Type) Then
                varGeometryCollectionSubtype = gmgstGeometrySubtype.Compound
                Exit For
            End If
        Next

        Return varGeometryCollectionSubtype
    End Function

    ''' <summary>
    ''' Maps the Type names of the geometry objects onto the editor's coarse subtypes.
    ''' </summary>
    Private Function GetGeometryTypeFromTextinformation(ByVal GeometryTypeName As String) As gmgstGeometrySubtype
        Select Case GeometryTypeName
            Case gmgtGeometryType.PointGeometry, gmgtGeometryType.OrientedPointGeometry
                Return gmgstGeometrySubtype.Point
            Case gmgtGeometryType.TextPointGeometry
                Return gmgstGeometrySubtype.Text
            Case gmgtGeometryType.LineGeometry, gmgtGeometryType.ArcGeometry, gmgtGeometryType.PolylineGeometry, gmgtGeometryType.CompositePolylineGeometry
                Return gmgstGeometrySubtype.Line
            Case gmgtGeometryType.PolygonGeometry, gmgtGeometryType.BoundaryGeometry, gmgtGeometryType.RectangleGeometry, gmgtGeometryType.CompositePolygonGeometry
                Return gmgstGeometrySubtype.Area
            Case gmgtGeometryType.GeometryCollection
                Return gmgstGeometrySubtype.Compound
            Case gmgtGeometryType.RasterGeometry
                Return gmgstGeometrySubtype.Coverage
            ' Any name not listed, including an empty one, gives unknown, which makes
            ' ReadObjectInformation reject the record.
            Case Else
                Return gmgstGeometrySubtype.unknown
        End Select
    End Function
End Class
