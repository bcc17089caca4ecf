' Plays the host's part, which can't be had here: builds the host's stand-in application with one
' feature class whose geometry field holds each WKT argument (an empty one for a feature without a
' geometry), opens the editor on each feature in turn, and prints what each feature's field holds
' at the end. See the README.
Imports Intergraph.GeoMedia.PClient
Imports Intergraph.GeoMedia.PView
Imports ObleRa

Module Program

    Sub Main(ByVal Arguments() As String)
        Dim GeoApp As New Application
        Dim Storage As New GeometryStorageService
        Dim Features As New GRecordset
        Features.AddField("ID", 4)
        ' Subtype 3, compound: a field that takes every kind of geometry.
        Features.AddField("Geometry", 32).SubType = 3
        For Feature As Integer = 0 To Arguments.Length - 1
            Dim Blob As Object = DBNull.Value
            If Arguments(Feature) <> "" Then Storage.GeometryToStorage(WKT2Geometry(Arguments(Feature)), Blob)
            Features.AddRow(Feature + 1, Blob)
        Next

        Dim Extension As New GeometryEditorExtension
        For Feature As Integer = 0 To Arguments.Length - 1
            Extension.ExtensionClicked(GeoApp, New SelectSetItem With {.Recordset = Features, .Bookmark = Feature, .GeometryFieldName = "Geometry"})
            ' The host's message loop, until the editor is hidden.
            Do While System.Windows.Forms.Application.OpenForms.OfType(Of Form)().Any(Function(Window) Window.Visible)
                System.Windows.Forms.Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop
        Next

        For Feature As Integer = 0 To Arguments.Length - 1
            Features.Bookmark = Feature
            Dim Geometry As Object = Nothing
            Dim Blob As Object = Features.GFields("Geometry").Value
            If Not IsDBNull(Blob) Then Storage.StorageToGeometry(Blob, Geometry)
            Console.WriteLine("Feature " & Feature + 1 & ": " & If(IsNothing(Geometry), "no geometry", Geometry2WKT(Geometry)))
        Next
    End Sub

End Module
