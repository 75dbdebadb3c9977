Public Class frmNotActivated

    Private Sub frmNotActivated_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The control box is hidden, so OK is the visible way to close.
        Me.Close()
    End Sub

    Private Sub lblPolarWebsite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPolarWebsite.Click

        ' The URL is kept apart from the label text, so change both together.
        Const url As String = "http://www.eltalio.example"
        ' Mono hands a URL to no desktop handler, so on Unix it goes to xdg-open.
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            System.Diagnostics.Process.Start("xdg-open", url)
        Else
            System.Diagnostics.Process.Start(url)
        End If

    End Sub
End Class
