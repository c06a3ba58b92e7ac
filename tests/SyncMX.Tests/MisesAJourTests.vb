'Mises à jour et dépendance manquante au démarrage : le serveur de mises à jour est le stand-in de stubs/UpdateServer, sur la boucle locale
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

    'L'action lance un téléchargement : attente de sa fin, traitée par SyncMX (abonné avant le test)
    Private Sub Telecharger(ByVal VpAction As Action)
        Dim VlFini As Boolean = False
        Dim VlFin As ComponentModel.AsyncCompletedEventHandler = Sub() VlFini = True
        AddHandler clsModule.VgClient.DownloadFileCompleted, VlFin
        VpAction()
        While Not VlFini
            Application.DoEvents()
        End While
        RemoveHandler clsModule.VgClient.DownloadFileCompleted, VlFin
    End Sub

    'Vérification explicite (menu ?) puis attente de la fin du téléchargement de l'historique
    Private Sub Verifier(ByVal VpForm As MainForm)
        Telecharger(Sub() Outils.Cliquer(VpForm, "mnuUpdates"))
    End Sub

    <Fact>
    Public Sub Plus_recente_a_jour_ou_serveur_injoignable()
        Dim VlForm As MainForm = Outils.Demarrer(), VlNew As String = Outils.VgDir & "/SyncMX.new"
        Publier("Updates/Historique.txt", "v2 : corrections")
        'Un SyncMX.new d'une mise à jour passée : ni l'historique ni un échec ne le lancent
        File.WriteAllText(VlNew, "ancien")
        File.SetLastWriteTimeUtc(VlNew, #1/1/2010#)

        Publier("Updates/TimeStamp.txt", "2099-01-01 00:00:00")
        Verifier(VlForm)
        Assert.True(clsModule.VgTray.Visible)
        Assert.Equal(#1/1/2099#, clsModule.VgRemoteDate)
        Assert.Equal("v2 : corrections", File.ReadAllText(Outils.VgDir & "/Historique.txt"))
        Assert.Equal(#1/1/2010#, File.GetLastWriteTimeUtc(VlNew))
        'Clic sur la bulle, SyncMX.new absent du serveur
        Telecharger(Sub() Outils.Appel(clsModule.VgTray, "OnBalloonTipClicked", EventArgs.Empty))
        Assert.Equal("Téléchargement échoué", VlForm.StatusTextGet)
        Assert.NotEqual(#1/1/2099#, File.GetLastWriteTimeUtc(VlNew))
        File.Delete(VlNew)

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
    Public Sub Dependance_manquante_telechargee()
        Dim VlDll As String = Outils.VgDir & "/SourceLibrary.dll"
        Directory.CreateDirectory(VmSite & "upload/SyncMX/Lib")
        File.Move(VlDll, VmSite & "upload/SyncMX/Lib/SourceLibrary.dll")

        Outils.Demarrer()

        Assert.True(File.Exists(VlDll))
        Assert.Contains("SyncMX a dû télécharger une dépendance : \SourceLibrary.dll", File.ReadAllText(Outils.VgDir & "/SyncMX.log"))
    End Sub

End Class
