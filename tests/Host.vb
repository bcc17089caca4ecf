Imports System.Reflection

''' <summary>
''' Plays the host for the tests: a stand-in application with one feature, opened through the
''' start class; answers the dialogs that a path opens and edits labels as the tree does.
''' </summary>
Friend Class Host
    Friend ReadOnly GeoApp As New Intergraph.GeoMedia.PView.Application
    Friend ReadOnly Features As New GRecordset
    Friend ReadOnly Field As GField
    Friend ReadOnly Extension As New GeometryEditorExtension
    Friend Editor As frmGeometryEditor

    ''' <summary>A feature whose geometry field holds the geometry, given as WKT or as an object; "" for none.</summary>
    Friend Sub New(ByVal Geometry As Object, Optional ByVal SubType As Integer = 3)
        Features.AddField("ID", 4)
        Field = Features.AddField("Geometry", 32)
        Field.SubType = SubType
        If TypeOf Geometry Is String AndAlso Geometry <> "" Then Geometry = WKT2Geometry(Geometry)
        Features.AddRow(1, If(TypeOf Geometry Is String, DBNull.Value, Blob(Geometry)))
    End Sub

    Friend Shared Function Blob(ByVal Geometry As Object) As Object
        Dim Storage As Object = Nothing
        Call New GeometryStorageService().GeometryToStorage(Geometry, Storage)
        Return Storage
    End Function

    ''' <summary>What the feature's field holds now, as WKT with one decimal.</summary>
    Friend Function StoredWKT() As String
        Dim Geometry As Object = Nothing
        If Not IsDBNull(Field.Value) Then Call New GeometryStorageService().StorageToGeometry(Field.Value, Geometry)
        Return Geometry2WKT(Geometry, 1)
    End Function

    Friend Function Open(Optional ByVal Item As SelectSetItem = Nothing) As frmGeometryEditor
        Extension.ExtensionClicked(GeoApp, If(Item, New SelectSetItem With {.Recordset = Features, .GeometryFieldName = "Geometry"}))
        Editor = Extension.frmEditor
        Application.DoEvents()
        Return Editor
    End Function

    ''' <summary>The selected tree's root geometry, as WKT with one decimal.</summary>
    Friend Function EditedWKT() As String
        Return Geometry2WKT(Editor.tvSelectedGeometry.Nodes(0).Tag, 1)
    End Function

    ''' <summary>Selects the node at the path of child indexes below the root.</summary>
    Friend Function SelectNode(ByVal ParamArray Path() As Integer) As TreeNode
        Dim Node As TreeNode = Editor.tvSelectedGeometry.Nodes(0)
        For Each Index As Integer In Path
            Node = Node.Nodes(Index)
        Next
        Editor.tvSelectedGeometry.SelectedNode = Node
        Return Node
    End Function

    ''' <summary>
    ''' Runs Action while each modal dialog that opens is handed to Answer once; returns the
    ''' dialogs' titles in order.
    ''' </summary>
    Friend Shared Function Answering(ByVal Action As Action, ByVal Answer As Action(Of Form)) As List(Of String)
        Dim Titles As New List(Of String)
        Dim Answered As New HashSet(Of Form)
        Using Watcher As New Timer With {.Interval = 50}
            AddHandler Watcher.Tick, Sub()
                                         For Each Dialog As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                             If Dialog.Modal AndAlso Dialog.Visible AndAlso Answered.Add(Dialog) Then
                                                 Titles.Add(Dialog.Text)
                                                 ' Answered after the tick, so that the timer ticks again for a dialog that the answer opens.
                                                 Dialog.BeginInvoke(Sub() Answer(Dialog))
                                             End If
                                         Next
                                     End Sub
            Watcher.Start()
            Action()
        End Using
        Return Titles
    End Function

    ''' <summary>Runs Action, pressing ButtonText on each dialog that opens.</summary>
    Friend Shared Function Pressing(ByVal ButtonText As String, ByVal Action As Action) As List(Of String)
        Return Answering(Action, Sub(Dialog) Press(Dialog, ButtonText))
    End Function

    Friend Shared Sub Press(ByVal Dialog As Form, ByVal ButtonText As String)
        Dialog.Controls.OfType(Of Button)().First(Function(Button) Button.Text.Replace("&", "") = ButtonText).PerformClick()
    End Sub

    ''' <summary>
    ''' Edits the node's label through the tree's own editor, where BeforeLabelEdit and
    ''' AfterLabelEdit may cancel it. Returns whether the label changed.
    ''' </summary>
    Friend Shared Function EditLabel(ByVal Tree As TreeView, ByVal Node As TreeNode, ByVal Label As String) As Boolean
        If Not Tree.LabelEdit Then Return False
        Tree.SelectedNode = Node
        Node.BeginEdit()
        If Not Node.IsEditing Then Return False
        CType(GetType(TreeView).GetField("edit_text_box", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Tree), TextBox).Text = Label
        Node.EndEdit(False)
        Return Node.Text = Label
    End Function
End Class
