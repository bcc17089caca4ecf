''' <summary>
''' The info dialog: the product's name, version and copyright from the assembly's attributes.
''' </summary>
Friend Class frmInfo

    Private Sub frmInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The add-in's own assembly, not the host program's.
        With New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(GetType(frmInfo).Assembly)
            Text = .ProductName
            lblInfo.Text = .ProductName & ControlChars.NewLine & .Version.ToString() & ControlChars.NewLine & .Copyright
        End With
    End Sub

End Class
