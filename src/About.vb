'Boîte "A propos" : nom, version et historique des mises à jour
Public Class About

    Public Sub AboutLoad(ByVal sender As Object, ByVal e As EventArgs)
        lblName.Text = Application.ProductName
        lblVersion.Text = "Version " & Application.ProductVersion & " - " & CgCodeLines.ToString & " lignes de code"

        'Historique téléchargé avec la vérification des mises à jour
        If File.Exists(Application.StartupPath & CgHSTFile) Then
            txtHistorique.Text = File.ReadAllText(Application.StartupPath & CgHSTFile)
        End If
    End Sub

    Public Sub BtOKClick(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub

End Class
