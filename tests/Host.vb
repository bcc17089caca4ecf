''' <summary>
''' Plays the host for the tests: a stand-in application with one feature, opened through the
''' start class, and a watcher that answers the message boxes and dialogs that a path opens.
''' </summary>
Friend Class Host
    Friend ReadOnly GeoApp As New Intergraph.GeoMedia.PView.Application
    Friend ReadOnly Features As New GRecordset
    Friend ReadOnly Field As GField
    Friend ReadOnly Extension As New GeometryEditorExtension
    Friend Editor As frmGeometryEditor

    ''' <summary>A feature whose geometry field holds the WKT's geometry; "" for none.</summary>
    Friend Sub New(ByVal WKT As String, Optional ByVal SubType As Integer = 3)
        Features.AddField("ID", 4)
        Field = Features.AddField("Geometry", 32)
        Field.SubType = SubType
        Features.AddRow(1, If(WKT = "", DBNull.Value, Blob(WKT2Geometry(WKT))))
    End Sub

    Friend Shared Function Blob(ByVal Geometry As Object) As Object
        Dim Storage As Object = Nothing
        Call New GeometryStorageService().GeometryToStorage(Geometry, Storage)
        Return Storage
    End Function

    ''' <summary>What the feature's field holds now, as WKT.</summary>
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
End Class
