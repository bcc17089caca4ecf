''' <summary>
''' Edits a clipboard entry as WKT or, for a text that begins with "{", as GeoJSON. OK reads the
''' text into EditedGeometryObject; a text that can't be read keeps the dialog open.
''' </summary>
Friend Class frmWKTGeoJSONEditor

    ''' <summary>
    ''' The geometry read from the text when OK was pressed, else Nothing.
    ''' </summary>
    Friend EditedGeometryObject As Object

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim strReadError As String = ""
        Try
            If txtGeometryString.Text.TrimStart().StartsWith("{") Then
                EditedGeometryObject = GM2GeoJSON2GM.GeoJSON2Geometry(txtGeometryString.Text)
            Else
                EditedGeometryObject = GM2WKT2GM.WKT2Geometry(txtGeometryString.Text)
            End If
        Catch ex As Exception
            EditedGeometryObject = Nothing
            strReadError = ex.Message
        End Try
        ' Nothing without an exception is a type that the reader doesn't know.
        If IsNothing(EditedGeometryObject) Then
            MsgBox(My.Resources.frmGeometryEditorStrings.msgGeometryError & ControlChars.NewLine & strReadError, MsgBoxStyle.Critical, My.Resources.frmGeometryEditorStrings.tleGeometryError)
        Else
            DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

End Class
