''' <summary>
''' Closes the dialog on a click on its background, the close button or either label, and tries to
''' open the site link, showing an error box if it can't.
''' </summary>
Public Class FormAcercaDe
    Private Sub FormAcercaDe_Click(sender As Object, e As System.EventArgs) Handles Me.Click
        Me.Close()
    End Sub

    Private Sub B_Cerrar_Click(sender As System.Object, e As System.EventArgs) Handles B_Cerrar.Click
        Me.Close()
    End Sub

    Private Sub L_SitioWeb_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles L_SitioWeb.LinkClicked
        Try
            System.Diagnostics.Process.Start("www.sitio.example")
            ' Runs only after Process.Start returns, so a failed launch leaves the link unvisited.
            e.Link.Visited = True
        Catch ex As Exception
            ' 0 + 16 is an OK button with the critical icon.
            MsgBox("No se pudo abrir el link www.sitio.example", 0 + 16, AppService.Name)
        End Try
    End Sub

    Private Sub L_Software_Click(sender As System.Object, e As System.EventArgs) Handles L_Software.Click
        Me.Close()
    End Sub

    Private Sub L_Version_Click(sender As System.Object, e As System.EventArgs) Handles L_Version.Click
        Me.Close()
    End Sub
End Class
