'Sources et récents, options, panneaux, aide, fenêtre
Public Class ReglagesTests
    Inherits TestsFenetre

    ''' <summary>
    ''' Both files live in the application folder VgDir; the tests read them to check what the form
    ''' persisted.
    ''' </summary>
    Private ReadOnly VmIni As String = Outils.VgDir & "/SyncMX.ini"
    Private ReadOnly VmLog As String = Outils.VgDir & "/SyncMX.log"

    'L'utilisateur choisit une entrée
    Private Shared Sub Choisir(ByVal VpCbo As ComboBox, ByVal VpIndex As Integer)
        VpCbo.SelectedIndex = VpIndex
        ' Setting SelectedIndex does not raise SelectionChangeCommitted, which WinForms raises
        ' only for user choices, so the handler is called directly.
        Outils.Appel(VpCbo, "OnSelectionChangeCommitted", EventArgs.Empty)
    End Sub

    '"Sélectionner..." puis le dossier VpDir dans la boîte de dialogue
    Private Shared Sub Parcourir(ByVal VpCbo As ComboBox, ByVal VpDir As String)
        ' The queued handler fills dlgBrowse and closes it with OK, as a user picking VpDir would.
        Outils.Repondre(Sub(VpDlg)
                            Outils.Champ(VpCbo.FindForm, "dlgBrowse").SelectedPath = VpDir
                            VpDlg.DialogResult = DialogResult.OK
                        End Sub)
        ' Choosing entry 0 is what opens the browse dialog.
        Choisir(VpCbo, 0)
    End Sub

    'Clic de souris sur un bouton du conteneur Actions
    Private Shared Sub Bouton(ByVal VpForm As MainForm, ByVal VpName As String)
        Dim VlBar As Object = Outils.Champ(VpForm, "cbarActions")
        ' The button's rectangle comes from ButtonRects, indexed by the button's position among
        ' the bar items.
        Dim VlRect As Rectangle = Outils.Appel(VlBar, "ButtonRects")(VlBar.Items.IndexOf(Outils.Champ(VpForm, VpName)))
        For Each VlEvent As String In {"OnMouseDown", "OnMouseUp", "OnMouseClick"}
            ' Down, Up, then Click at 5 px inside the button, in the order a real click raises
            ' them.
            Outils.Appel(VlBar, VlEvent, New MouseEventArgs(MouseButtons.Left, 1, VlRect.X + 5, VlRect.Y + 5, 0))
        Next
    End Sub

    'Outils > Options, réglée puis validée
    Private Shared Sub Regler(ByVal VpForm As MainForm, ByVal VpReglage As Action(Of Object))
        Outils.Repondre(Sub(VpDlg)
                            VpReglage(VpDlg)
                            ' Clicking btOK validates and saves the options; without it the
                            ' settings would not be applied.
                            Outils.Champ(VpDlg, "btOK").PerformClick()
                        End Sub)
        Outils.Cliquer(VpForm, "mnuOptions")
    End Sub

    <Fact>
    Public Sub Sources_et_recents()
        Dim VlX As String = Outils.Dossier(), VlY As String = Outils.Dossier(), VlA As String = VlX & "a", VlB As String = VlY & "b"
        ' Each combo starts with one stored recent: X for source 1 and Y for source 2.
        File.AppendAllText(VmIni, "[cboSource1]" & vbLf & "1=" & VlX & vbLf & "[cboSource2]" & vbLf & "1=" & VlY & vbLf)
        Outils.Fichier(VlA & "/", "a.txt", "a", Date.UtcNow)
        Outils.Fichier(VlB & "/", "b.txt", "b", Date.UtcNow)
        Dim VlForm As MainForm = Outils.Demarrer(), VlSynchro As Object = Outils.Champ(VlForm, "mnuSynchro")

        Parcourir(VlForm.cboSource1, VlA)
        Parcourir(VlForm.cboSource2, VlB)

        ' In source 2, entry 0 is the select entry, entry 1 is Y and entry 2 is the newly browsed
        ' B.
        Assert.Equal(2, VlForm.cboSource2.SelectedIndex)
        ' A is appended as entry 2 of the cboSource1 section.
        Assert.Contains("[cboSource1]" & vbLf & "1=" & VlX & vbLf & "2=" & VlA & vbLf, File.ReadAllText(VmIni))
        Assert.Contains("Nouveau répertoire favori (" & VlB & ").", File.ReadAllText(VmLog))
        Outils.Cliquer(VlForm, "mnuCompare")
        ' Recents are paired: choosing X in source 1 brings back Y in source 2, and that pair was
        ' never compared, so synchronisation is off.
        Choisir(VlForm.cboSource1, 1)
        Assert.Equal(VlY, VlForm.cboSource2.Text)
        Assert.False(VlSynchro.Enabled)
        ' A is paired with B, which was compared above, so synchronisation is enabled.
        Choisir(VlForm.cboSource1, 2)
        Assert.Equal(VlB, VlForm.cboSource2.Text)
        Assert.True(VlSynchro.Enabled)
        'Un dossier jamais comparé ne se synchronise pas
        Parcourir(VlForm.cboSource1, Outils.Dossier())
        Assert.False(VlSynchro.Enabled)
        ' Reselecting A before closing is what the restart below restores.
        Choisir(VlForm.cboSource1, 2)
        Outils.Fermer(VlForm)

        VlForm = Outils.Demarrer()
        Assert.Equal(VlA, VlForm.cboSource1.Text)
        Assert.Equal(VlB, VlForm.cboSource2.Text)
        Outils.Cliquer(VlForm, "mnuDeleteRecents")
        ' One item remains in each combo, and the ini no longer holds any combo section.
        Assert.Equal({1, 1}, {VlForm.cboSource1.Items.Count, VlForm.cboSource2.Items.Count})
        Assert.DoesNotContain("[cboSource", File.ReadAllText(VmIni))
        'Déjà enregistré depuis (à la casse près) : le récent n'est pas écrit deux fois
        File.AppendAllText(VmIni, "[cboSource1]" & vbLf & "1=" & VlA.ToUpper & vbLf)
        Parcourir(VlForm.cboSource1, VlA)
        ' The ini still ends with the uppercase entry, showing the match ignores case.
        Assert.EndsWith("[cboSource1]" & vbLf & "1=" & VlA.ToUpper & vbLf, File.ReadAllText(VmIni))
    End Sub

    <Fact>
    Public Sub Options_sauvegardees_appliquees_et_rechargees()
        'HKEY_CLASSES_ROOT : registre machine de Mono, ici dans /tmp
        Dim VlReg As String = Outils.Dossier()
        ' Redirects Mono's machine registry to a temporary folder; the ClassesRoot/folder/shell
        ' tree gives shell integration a place to write.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", VlReg)
        Directory.CreateDirectory(VlReg & "ClassesRoot/folder/shell")
        Dim VlA As String = Outils.Dossier(), VlB As String = Outils.Dossier()
        Outils.Fichier(VlA, "a.txt", "aa", Date.UtcNow)
        ' Both files are 2 bytes and B is a day newer, so only a date criterion would see them as
        ' different.
        Outils.Fichier(VlB, "a.txt", "bb", Date.UtcNow.AddDays(1))
        Dim VlForm As MainForm = Outils.Demarrer()

        'Cases inversées (sauf CheckForUpdate et RestoreSize, vu par le test de la fenêtre), décalage -3, tolérance 5, critère de taille
        Regler(VlForm, Sub(VpDlg)
                           For Each VlCtl As Object In Outils.Champ(VpDlg, "grpOptions").Controls
                               ' Tag is compared late-bound; every other checkbox of grpOptions is
                               ' flipped.
                               If TypeOf VlCtl Is CheckBox AndAlso VlCtl.Tag <> "CheckForUpdate" AndAlso VlCtl.Tag <> "RestoreSize" Then VlCtl.Checked = Not VlCtl.Checked
                           Next
                           Outils.Champ(VpDlg, "nudTimeOffset").Value = -3
                           Outils.Champ(VpDlg, "nudTimeTolerance").Value = 5
                           Outils.Champ(VpDlg, "cboCritere").SelectedIndex = 1
                       End Sub)

        Assert.Contains("Nouvelles préférences sauvegardées.", File.ReadAllText(VmLog))
        ' Enabling shell integration registers the executable with a "%1" argument on folders.
        Assert.Equal(Application.ExecutablePath & " ""%1""", Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("Folder\shell\SyncMXShell\command").GetValue(""))
        'Comparaison : tailles égales, rien à copier, ni tailles ni totaux, récapitulatif caché
        VlForm.cboSource1.Text = VlA
        VlForm.cboSource2.Text = VlB
        Outils.Cliquer(VlForm, "mnuCompare")
        Dim VlGrid As Object = Outils.Champ(VlForm, "grdReport")
        ' With the size criterion, equal sizes leave nothing to copy, and the inverted options
        ' keep a single column; 4 rows remain.
        Assert.Equal({1, 4}, {VlGrid.ColumnsCount, VlGrid.RowsCount})
        Assert.False(Outils.Champ(VlForm, "grpReport").Visible)

        'Redémarrage : chaque réglage relu de SyncMX.ini
        Dim VlChamps = GetType(Options.clsSettings).GetFields, VlAvant = VlChamps.Select(Function(f) f.GetValue(Options.VgSettings)).ToList
        Outils.Fermer(VlForm)
        ' Defaults are restored before restarting, so equal values can only come from SyncMX.ini.
        Options.VgSettings = New Options.clsSettings
        VlForm = Outils.Demarrer()
        Assert.Equal(VlAvant, VlChamps.Select(Function(f) f.GetValue(Options.VgSettings)))

        Regler(VlForm, Sub(VpDlg) Outils.Champ(VpDlg, "chkShellIntegration").Checked = False)
        ' Unchecking removes the whole SyncMXShell key.
        Assert.Null(Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("Folder\shell\SyncMXShell"))
    End Sub

    <Fact>
    Public Sub Journal_et_panneaux()
        Dim VlForm As MainForm = Outils.Demarrer(), VlLog As TextBox = Outils.Champ(VlForm, "txtLog")
        ' Guarantees the log file exists and has content to display.
        clsModule.LOGWrite("Ligne de fin")
        ' Visible panels are joined by spaces, so each assertion also checks that exactly one
        ' panel is shown.
        Dim VlVus = Function() String.Join(" ", {"grpRule", "grpReport", "grpLog"}.Where(Function(n) Outils.Champ(VlForm, n).Visible))

        Bouton(VlForm, "btLog")
        Assert.Equal("grpLog", VlVus())
        Assert.Equal(File.ReadAllText(VmLog), VlLog.Text)
        ' The caret is placed at the end, so the latest line is in view.
        Assert.Equal(VlLog.Text.Length, VlLog.SelectionStart)
        Bouton(VlForm, "btRule")
        Assert.Equal("grpRule", VlVus())
        Bouton(VlForm, "btReport")
        Assert.Equal("grpReport", VlVus())

        Outils.Cliquer(VlForm, "mnuDeleteLog")
        Assert.False(File.Exists(VmLog))
        Assert.Equal("", VlLog.Text)
    End Sub

    <Fact>
    Public Sub A_propos_et_aide()
        File.WriteAllText(Outils.VgDir & "/Historique.txt", "Historique v1")
        Dim VlVu As String = "", VlForm As MainForm = Outils.Demarrer()
        Outils.Repondre(Sub(VpDlg)
                            ' Captures the title, version label and history text, then closes with
                            ' OK.
                            VlVu = VpDlg.Text & "|" & Outils.Champ(VpDlg, "lblVersion").Text & "|" & Outils.Champ(VpDlg, "txtHistorique").Text
                            VpDlg.DialogResult = DialogResult.OK
                        End Sub)
        Outils.Cliquer(VlForm, "mnuAbout")
        ' Removed once read, so other tests do not see this history file.
        File.Delete(Outils.VgDir & "/Historique.txt")
        Assert.Matches("^A propos de SyncMX\|Version .+ - " & clsModule.CgCodeLines & " lignes de code\|Historique v1$", VlVu)

        'MONO_HELP_VIEWER : un script qui note le fichier reçu
        Dim VlV As String = Outils.Dossier() & "v"
        ' The script writes to .t and then renames it to .r, so .r appears only with its full
        ' content.
        File.WriteAllText(VlV, "#!/bin/sh" & vbLf & "printf %s ""$1"" >$0.t; mv $0.t $0.r" & vbLf)
        Process.Start("chmod", "+x " & VlV).WaitForExit()
        Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", VlV)
        Outils.Cliquer(VlForm, "mnuTopics")
        ' The viewer is launched asynchronously, so the test waits up to 10 s.
        Threading.SpinWait.SpinUntil(Function() File.Exists(VlV & ".r"), 10000)
        Assert.Equal(Outils.VgDir & "/SyncMX.chm", File.ReadAllText(VlV & ".r"))
    End Sub

    <Fact>
    Public Sub Fenetre_restauree_et_Quitter()
        ' RestoreSize is switched on in the ini, so the size is saved on close and applied on
        ' start.
        File.WriteAllText(VmIni, File.ReadAllText(VmIni).Replace("RestoreSize=False", "RestoreSize=True"))
        Dim VlForm As MainForm = Outils.Demarrer()
        VlForm.Size = New Size(800, 600)
        Outils.Fermer(VlForm)
        ' Closing writes the normal-state width, height and window state.
        Assert.Contains("RestoredWidth=800" & vbLf & "RestoredHeight=600" & vbLf & "RestoredState=Normal" & vbLf, File.ReadAllText(VmIni))

        VlForm = Outils.Demarrer()
        Assert.Equal(New Size(800, 600), VlForm.Size)
        Outils.Cliquer(VlForm, "mnuExit")
        ' Quitting through the menu disposes the form.
        Assert.True(VlForm.IsDisposed)
    End Sub

End Class
