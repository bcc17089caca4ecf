''' <summary>
''' The class that the host calls with its application object and the selected object (a select
''' set item of type "GeometryObject", "RecordObject" or "RecordsetObject").
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)> _
<System.Runtime.InteropServices.ProgId("ObleRa.GeometryEditorExtension")> _
Public Class GeometryEditorExtension

    ' Created once and hidden instead of closed, so the same editor, with its clipboard list, serves
    ' the next feature.
    Friend frmEditor As frmGeometryEditor

    Public Sub ExtensionClicked(ByVal GeoApp As Object, ByVal SelectedObject As Object)
        objGeoApp = GeoApp
        If IsNothing(frmEditor) Then frmEditor = New frmGeometryEditor
        ' Shown first, so that its Load has defined the preview styles before the feature is read and previewed.
        frmEditor.Show()
        If IsNothing(frmEditor.ReadObjectInformation(SelectedObject)) Then frmEditor.Hide()
    End Sub

End Class
