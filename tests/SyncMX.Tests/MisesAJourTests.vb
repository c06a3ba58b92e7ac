'J18 et la dépendance manquante de J1 : le serveur de mises à jour est le stand-in de stubs/UpdateServer, sur la boucle locale
Imports System.Net
Imports UpdateServer

Public Class MisesAJourTests
    Inherits TestsFenetre

    Private ReadOnly VmSite As String = Outils.Dossier()
    Private ReadOnly VmServeur As New clsUpdateServer(VmSite, 0)

    Public Sub New()
        Outils.VgMessages.Clear()
        File.Delete(Outils.VgDir & "/Historique.txt")
        VmServeur.Start()
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & VmServeur.Port)
    End Sub

    Public Overrides Sub Dispose()
        VmServeur.Stop()
        MyBase.Dispose()
    End Sub

    Private Sub Publier(ByVal VpRel As String, ByVal VpText As String)
        Outils.Fichier(VmSite, "upload/SyncMX/" & VpRel, VpText, Date.UtcNow)
    End Sub

    'Vérification explicite (menu ?) puis attente de la fin du téléchargement de l'historique
    Private Sub Verifier(ByVal VpForm As MainForm)
        Outils.Cliquer(VpForm, "mnuUpdates")
        While clsModule.VgClient.IsBusy
            Application.DoEvents()
        End While
    End Sub

    <Fact>
    Public Sub J18_Plus_recente_a_jour_ou_serveur_injoignable()
        Dim VlForm As MainForm = Outils.Demarrer()
        Publier("Updates/Historique.txt", "v2 : corrections")

        Publier("Updates/TimeStamp.txt", "2099-01-01 00:00:00")
        Verifier(VlForm)
        Assert.True(clsModule.VgTray.Visible)
        Assert.Equal(#1/1/2099#, clsModule.VgRemoteDate)
        Assert.Equal("v2 : corrections", File.ReadAllText(Outils.VgDir & "/Historique.txt"))
        clsModule.VgTray.Visible = False  'la bulle se referme

        Publier("Updates/TimeStamp.txt", "2000-01-01 00:00:00")
        Outils.Repondre(Outils.Bouton(DialogResult.OK))
        Verifier(VlForm)

        VmServeur.Stop()
        Outils.Repondre(Outils.Bouton(DialogResult.OK))
        Verifier(VlForm)

        Assert.Equal({"Vous disposez déjà de la dernière version de SyncMX !",
                      "La connexion au serveur a échoué..." & vbCrLf & "Vérifier la connectivité à Internet et les paramètres du pare-feu."},
                     Outils.VgMessages)
    End Sub

    <Fact>
    Public Sub J1_Dependance_manquante_telechargee()
        Dim VlDll As String = Outils.VgDir & "/SourceLibrary.dll"
        Directory.CreateDirectory(VmSite & "upload/SyncMX/Lib")
        File.Move(VlDll, VmSite & "upload/SyncMX/Lib/SourceLibrary.dll")

        Outils.Demarrer()

        Assert.True(File.Exists(VlDll))
        Assert.Contains("SyncMX a dû télécharger une dépendance : \SourceLibrary.dll", File.ReadAllText(Outils.VgDir & "/SyncMX.log"))
    End Sub

End Class
