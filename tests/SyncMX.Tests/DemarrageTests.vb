'Démarrage, démarrage sur un dossier, seconde instance
Public Class DemarrageTests
    Inherits TestsFenetre

    <Fact>
    Public Sub Demarrage_charge_recents_reglages_et_journal()
        Dim VlRecent As String = Outils.Dossier()
        ' Adds a recent folder to both the cboSource1 list section and the Recents section of the
        ' delivered SyncMX.ini.
        File.AppendAllText(Outils.VgDir & "/SyncMX.ini", "[cboSource1]" & vbLf & "1=" & VlRecent & vbLf & "[Recents]" & vbLf & "cboSource1=" & VlRecent & vbLf)
        ' Flips a stored setting so the test can check that settings are read from the file.
        File.WriteAllText(Outils.VgDir & "/SyncMX.ini", File.ReadAllText(Outils.VgDir & "/SyncMX.ini").Replace("ShowSize=True", "ShowSize=False"))

        Dim VlForm As MainForm = Outils.Demarrer()

        Assert.Equal("SyncMX", VlForm.Text)
        Assert.Contains(VlRecent, VlForm.cboSource1.Items.Cast(Of Object).Select(Function(o) o.ToString))
        Assert.Equal(VlRecent, VlForm.cboSource1.Text)
        Assert.False(Options.VgSettings.ShowSize)
        Assert.True(Directory.Exists(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "SyncMX")))
        Assert.Contains("SyncMX a démarré avec succès.", File.ReadAllText(Outils.VgDir & "/SyncMX.log"))
    End Sub

    <Fact>
    Public Sub Fichier_requis_introuvable_arrete_le_programme()
        ' A copy of the program folder lacking SyncMX.chm, run as a separate mono process so that
        ' its startup check cannot stop the test host.
        Dim VlCopie As String = Outils.Dossier()
        For Each VlFile As String In Directory.GetFiles(Outils.VgDir)
            File.Copy(VlFile, VlCopie & Path.GetFileName(VlFile))
        Next
        File.Delete(VlCopie & "SyncMX.chm")
        Dim VlInfo As New ProcessStartInfo("mono", "SyncMX.exe") With {.WorkingDirectory = VlCopie, .UseShellExecute = False}
        VlInfo.EnvironmentVariables("http_proxy") = "http://127.0.0.1:9"   'serveur injoignable

        Using VlProcess As Process = Process.Start(VlInfo)
            Dim VlLimite As Date = Now.AddSeconds(30)
            ' The log is polled for up to 30 seconds until the missing-file line appears.
            While Not (File.Exists(VlCopie & "SyncMX.log") AndAlso File.ReadAllText(VlCopie & "SyncMX.log").Contains("impossible de trouver \SyncMX.chm")) AndAlso Now < VlLimite
                Threading.Thread.Sleep(200)
            End While
            Assert.False(VlProcess.HasExited)   'l'avertissement attend l'utilisateur
            ' The process is killed because its warning box would otherwise never close.
            VlProcess.Kill()
        End Using
        Assert.Contains("SyncMX n'a pas pu démarrer correctement (impossible de trouver \SyncMX.chm).", File.ReadAllText(VlCopie & "SyncMX.log"))
        ' The failure is logged and the success line is not written.
        Assert.False(File.ReadAllText(VlCopie & "SyncMX.log").Contains("démarré avec succès"))
    End Sub

    <Fact>
    Public Sub Demarrage_sur_un_dossier()
        Dim VlDir As String = Outils.Dossier()

        ' The folder passed on the command line becomes source 1. Synchronising stays disabled
        ' until a comparison has run.
        Dim VlForm As MainForm = Outils.Demarrer(VlDir)

        Assert.Equal(VlDir, VlForm.cboSource1.Text)
        Assert.False(DirectCast(Outils.Champ(VlForm, "mnuSynchro"), ToolStripMenuItem).Enabled)
        Assert.False(DirectCast(Outils.Champ(VlForm, "btSynchroT"), ToolStripItem).Enabled)
    End Sub

    <Fact>
    Public Sub Message_d_une_seconde_instance()
        Dim VlForm As MainForm = Outils.Demarrer()
        Dim VlDir As String = Outils.Dossier()
        ' Registers the folder path as a global atom through the program's own private
        ' declaration.
        Dim VlAtom As UShort = GetType(clsInteraction).GetMethod("GlobalAddAtom", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).Invoke(Nothing, {VlDir})

        ' Message 1024 (WM_USER) carrying the atom in LParam is handed straight to WndProc, as a
        ' second instance would send it. The assert checks that its folder lands in source 2.
        Outils.Appel(VlForm, "WndProc", Message.Create(VlForm.Handle, 1024, IntPtr.Zero, New IntPtr(VlAtom)))

        Assert.Equal(VlDir, VlForm.cboSource2.Text)
        Assert.False(DirectCast(Outils.Champ(VlForm, "mnuSynchro"), ToolStripMenuItem).Enabled)
    End Sub

End Class
