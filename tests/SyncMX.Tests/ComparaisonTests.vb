'Comparer, parcourir, synchroniser, enchaîner ; puis les règles dont ils dépendent
Public Class ComparaisonTests
    Inherits TestsFenetre

    Private Shared ReadOnly CmT0 As New Date(2020, 1, 1, 12, 0, 0, DateTimeKind.Utc)
    Private Const Cm12 As String = "Fichiers à copier de 1 vers 2", Cm21 As String = "Fichiers à copier de 2 vers 1"
    Private Const Cm1 As String = "Fichiers à supprimer sur 1", Cm2 As String = "Fichiers à supprimer sur 2"
    Private ReadOnly VmForm As MainForm

    Public Sub New()
        VmForm = Outils.Demarrer()
    End Sub

#Region "Outils"
    'd\n1 plus récent sur 1, d\n2 plus récent sur 2, d\u1 seul sur 1, d\u2 seul sur 2, d\eq et e\eq égaux
    Private Function Sources() As String()
        Dim VlDirs() As String = {Outils.Dossier(), Outils.Dossier()}
        Outils.Fichier(VlDirs(0), "d/n1.txt", "un", CmT0.AddHours(1)) : Outils.Fichier(VlDirs(1), "d/n1.txt", "deux", CmT0)
        Outils.Fichier(VlDirs(0), "d/n2.txt", "un", CmT0) : Outils.Fichier(VlDirs(1), "d/n2.txt", "deux", CmT0.AddHours(1))
        Outils.Fichier(VlDirs(0), "d/u1.txt", New String("u"c, 4096), CmT0) : Outils.Fichier(VlDirs(1), "d/u2.txt", "deux", CmT0)
        For Each VlDir As String In VlDirs
            Outils.Fichier(VlDir, "d/eq.txt", "eq", CmT0) : Outils.Fichier(VlDir, "e/eq.txt", "eq", CmT0)
        Next
        Return VlDirs
    End Function

    'Racines saisies sans "/" final, comme le sélecteur de dossier les donne
    Private Sub Comparer(ByVal VpDirs() As String, Optional ByVal VpMenu As String = "mnuCompare")
        ' Dossier returns roots ending in "/", so the slash is trimmed to match what the folder
        ' picker would give.
        VmForm.cboSource1.Text = VpDirs(0).TrimEnd("/"c)
        VmForm.cboSource2.Text = VpDirs(1).TrimEnd("/"c)
        Outils.Cliquer(VmForm, VpMenu)
    End Sub

    Private Function Liste(ByVal VpCote As Integer) As ArrayList
        ' Reads the private field VmListe1 or VmListe2 by reflection: the ArrayList of clsFile
        ' entries for that side. The report theory below adds entries to it directly.
        Return Outils.Champ(VmForm, "VmListe" & VpCote)
    End Function

    Private Function Etat(ByVal VpCote As Integer, ByVal VpPath As String) As clsFile.EgStatus
        ' Paths are stored relative and with backslashes, so a file written as "d/n1.txt" is
        ' looked up as "d\n1.txt". First throws if the path is not in the list.
        Return Liste(VpCote).Cast(Of clsFile).First(Function(f) f.Path = VpPath).Etat
    End Function

    Private Function Grille(ByVal VpRow As Integer, Optional ByVal VpCol As Integer = 0) As String
        Dim VlGrd As SourceGrid2.Grid = Outils.Champ(VmForm, "grdReport")
        ' Returns Nothing beyond the last row, so a test can assert that a row does not exist (row
        ' 10 below).
        Return If(VpRow < VlGrd.RowsCount, Convert.ToString(VlGrd(VpRow, VpCol).Value), Nothing)
    End Function

#End Region

#Region "Fonctions"
    <Fact>
    Public Sub Comparer_apparie_marque_et_rapporte()
        Dim VlDirs() As String = Sources()

        Comparer(VlDirs, "btCompare")

        ' The comparison is saved as XML under Personal/SyncMX, named after the side 1 root with
        ' its slashes removed. The next assert checks that nothing is written inside the source
        ' itself.
        Assert.Contains("u1.txt", File.ReadAllText(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "SyncMX", VlDirs(0).Replace("/", "") & ".xml")))
        Assert.Empty(Directory.GetFiles(VlDirs(0), "*.xml", SearchOption.AllDirectories))
        Assert.Equal({clsFile.EgStatus.MostRecent, clsFile.EgStatus.LessRecent, clsFile.EgStatus.OnlyMe, clsFile.EgStatus.Equal},
                     {Etat(1, "d\n1.txt"), Etat(1, "d\n2.txt"), Etat(2, "d\u2.txt"), Etat(2, "e\eq.txt")})
        Dim VlRacine As TreeNode = DirectCast(Outils.Champ(VmForm, "tvwDirectory"), TreeView).Nodes(0)
        Assert.Equal("Racine", VlRacine.Text)
        ' Each child node is reduced to its name plus its image index. d, which holds differing
        ' files, gets image 1, and e, which holds only equal files, gets image 0.
        Assert.Equal({"d1", "e0"}, VlRacine.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text & n.ImageIndex).OrderBy(Function(s) s))
        ' The four differing files are n1, n2, u1 and u2. Their 2 + 4 + 4096 + 4 = 4106 bytes are
        ' shown as "4 Ko".
        Assert.Equal({"4 fichiers à synchroniser", "4 Ko"}, {Grille(1), Grille(1, 1)})
        ' Files that are newer on one side, or only on that side, are listed under copying from
        ' that side to the other.
        Assert.Equal({Cm12, Cm12, Cm21, Cm21}, {"d\n1.txt", "d\u1.txt", "d\n2.txt", "d\u2.txt"}.Select(Function(VlPath) Outils.Section(VmForm, VlPath)))
        ' Rows 8 and 9 are the two empty deletion sections. Nothing follows them.
        Assert.Equal({Cm1, Cm2, Nothing}, {Grille(8), Grille(9), Grille(10)})
        Assert.True(DirectCast(Outils.Champ(VmForm, "grpReport"), Control).Visible)
    End Sub

    <Fact>
    Public Sub Parcourir_liste_couleurs_et_filtres()
        Comparer(Sources)
        Dim VlTvw As TreeView = Outils.Champ(VmForm, "tvwDirectory"), VlLvw As ListView = Outils.Champ(VmForm, "lvwFiles")
        Dim VlNode As TreeNode = VlTvw.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "d")
        ' The point is taken 4 pixels inside the node bounds, so the tree's hit test lands on node
        ' d.
        Dim VlClic As New MouseEventArgs(MouseButtons.Left, 1, VlNode.Bounds.X + 4, VlNode.Bounds.Y + 4, 0)

        ' A down and up pair sent through the protected handlers, as a real click would be. The
        ' assert below relies on it filling the file list with the contents of d.
        Outils.Appel(VlTvw, "OnMouseDown", VlClic)
        Outils.Appel(VlTvw, "OnMouseUp", VlClic)

        'Couleur, nom, puis date et taille sur 1 et sur 2
        Dim VlT0 As String = "|" & CmT0.ToLocalTime.ToString & "|0 Ko", VlT1 As String = "|" & CmT0.AddHours(1).ToLocalTime.ToString & "|0 Ko"
        ' Each item gives its colour, then its name, date and size on 1, then on 2. u1 has no
        ' side-2 columns, so its trailing separators are trimmed. u2 has empty side-1 columns,
        ' hence "||". The colours are Black for equal, Blue for newer on 1, Red for newer on 2,
        ' Green for only on 1 and Violet for only on 2.
        Assert.Equal({"Black|eq.txt" & VlT0 & VlT0, "Blue|n1.txt" & VlT1 & VlT0, "Red|n2.txt" & VlT0 & VlT1, "Green|u1.txt" & VlT0.Replace("0 Ko", "4 Ko"), "Violet|u2.txt||" & VlT0},
                     VlLvw.Items.Cast(Of ListViewItem).OrderBy(Function(i) i.Text).Select(Function(i) (i.ForeColor.Name & "|" & String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))).TrimEnd("|"c)))
        ' Item i must use image i. Comparing against the full image count also ties the number of
        ' images to the number of items.
        Assert.Equal(Enumerable.Range(0, VlLvw.SmallImageList.Images.Count), VlLvw.Items.Cast(Of ListViewItem).Select(Function(i) i.ImageIndex))
        ' Each filter menu, when unchecked, hides exactly one of the five files. The second click
        ' restores it before the next menu is tried.
        For Each VlMenu As String In {"mnuRecentOn1", "mnuRecentOn2", "mnuNewOn1", "mnuNewOn2", "mnuEquals"}
            Outils.Cliquer(VmForm, VlMenu)
            Assert.Equal(4, VlLvw.Items.Count)
            Outils.Cliquer(VmForm, VlMenu)
        Next
        Outils.Cliquer(VmForm, "mnuCheckNone")
        Assert.Equal(0, VlLvw.Items.Count)
        Outils.Cliquer(VmForm, "mnuCheckAll")
        Assert.Equal(5, VlLvw.Items.Count)
    End Sub

    <Fact>
    Public Sub Synchroniser_partiellement_puis_totalement()
        Dim VlDirs() As String = Sources()
        Outils.Fichier(VlDirs(0), "d/x1.txt", "x", CmT0) : Outils.Fichier(VlDirs(1), "d/x2.txt", "x", CmT0)
        ' SyncMX.cfg holds one per-file rule per line as "path:Rule", so x1 and x2 are marked for
        ' deletion.
        File.WriteAllText(Outils.VgDir & "/SyncMX.cfg", "d\x1.txt:Delete" & vbLf & "d\x2.txt:Delete" & vbLf)
        'Première lettre de chaque fichier sur 1 puis sur 2 ("-" : absent)
        Dim VlLire = Function(VpDir As String, VpRel As String) If(File.Exists(VpDir & VpRel), File.ReadAllText(VpDir & VpRel).Substring(0, 1), "-")
        Dim VlDisque = Function() String.Join(" ", {"n1", "n2", "u1", "u2", "x1", "x2"}.Select(Function(f) VlLire(VlDirs(0), "d/" & f & ".txt") & VlLire(VlDirs(1), "d/" & f & ".txt")))

        Comparer(VlDirs)
        ' With only Rule2 and Rule3 set, the partial sync copies n2 and u2 to side 1 and deletes
        ' x1. It leaves n1, u1 and x2 as they were.
        Options.VgSettings.Rule1 = False : Options.VgSettings.Rule2 = True : Options.VgSettings.Rule3 = True : Options.VgSettings.Rule4 = False
        Outils.Cliquer(VmForm, "mnuSynchroP")
        Assert.Equal("ud dd u- dd -- -x", VlDisque())

        ' The comparison is redone because the partial sync changed the disk.
        Comparer(VlDirs)
        Outils.Cliquer(VmForm, "btSynchroT")
        ' The full sync finishes the job: n1 and u1 go to side 2, and x2 is deleted.
        Assert.Equal("uu dd uu dd -- --", VlDisque())
        ' The three remaining actions are n1, u1 and x2. Their total is dominated by u1's 4096
        ' bytes.
        Assert.Contains("* 3 fichiers à traiter, pour un total de 4 Ko.", File.ReadAllText(Outils.VgDir & "/SyncMX.log"))
        Assert.All(Liste(1).Cast(Of clsFile), Sub(f) Assert.Equal(clsFile.EgStatus.Equal, f.Etat))
        Assert.Equal("0 fichiers à synchroniser", Grille(1))
    End Sub

    <Fact>
    Public Sub Comparer_et_enchainer_jusqu_a_Termine()
        Dim VlA() As String = Sources(), VlB() As String = Sources()
        VmForm.cboSource1.Items.AddRange({VlA(0).TrimEnd("/"c), VlB(0).TrimEnd("/"c)})
        VmForm.cboSource2.Items.AddRange({VlA(1).TrimEnd("/"c), VlB(1).TrimEnd("/"c)})
        ' Both pairs are in the drop-downs and the second pair, B, is selected.
        VmForm.cboSource1.SelectedIndex = 1 : VmForm.cboSource2.SelectedIndex = 1

        Outils.Cliquer(VmForm, "mnuCompareChain")
        Outils.Cliquer(VmForm, "mnuSynchroT")
        ' After the first full sync in chain mode, source 1 shows pair B with a trailing "\"
        ' instead of the trimmed "/".
        Assert.Equal(VlB(0).TrimEnd("/"c) & "\", VmForm.cboSource1.Text)
        ' Queues an OK for the next modal box, which the second full sync raises.
        Outils.Repondre(Outils.Bouton(DialogResult.OK))
        Outils.Cliquer(VmForm, "mnuSynchroT")

        ' u2 reached side 1 of both A and B, and u1 reached side 2 of B, so both pairs were
        ' processed.
        Assert.True(File.Exists(VlA(0) & "d/u2.txt") And File.Exists(VlB(0) & "d/u2.txt") And File.Exists(VlB(1) & "d/u1.txt"))
        Assert.Equal("Terminé !", Outils.VgMessages.Last)
    End Sub
#End Region

#Region "Règles"
    'Critère (0 date, 1 taille), décalage (h), tolérance (s), écart de date 1 - 2 (s), tailles, état du fichier 1
    <Theory>
    <InlineData(0, 0, 2, 2, 1, 1, clsFile.EgStatus.Equal)>
    <InlineData(0, 0, 2, 3, 1, 1, clsFile.EgStatus.MostRecent)>
    <InlineData(0, 0, 2, -3, 1, 1, clsFile.EgStatus.LessRecent)>
    <InlineData(0, 1, 2, 3599, 1, 1, clsFile.EgStatus.Equal)>
    <InlineData(0, 1, 0, 0, 1, 1, clsFile.EgStatus.LessRecent)>
    <InlineData(0, 0, 3600, 3600, 1, 1, clsFile.EgStatus.Equal)>
    <InlineData(1, 0, 2, -60, 5, 3, clsFile.EgStatus.MostRecent)>
    <InlineData(1, 0, 2, 60, 3, 5, clsFile.EgStatus.LessRecent)>
    <InlineData(1, 0, 2, 60, 4, 4, clsFile.EgStatus.Equal)>
    Public Sub Appariement_par_date_decalage_tolerance_ou_par_taille(ByVal VpCritere As Integer, ByVal VpOffset As Integer, ByVal VpTolerance As Integer, ByVal VpEcart As Integer, ByVal VpTaille1 As Integer, ByVal VpTaille2 As Integer, ByVal VpEtat As clsFile.EgStatus)
        Dim VlDirs() As String = {Outils.Dossier(), Outils.Dossier()}
        ' File 1 is VpEcart seconds later than file 2. For example, −3 makes it 3 seconds older.
        Outils.Fichier(VlDirs(0), "f.txt", New String("a"c, VpTaille1), CmT0.AddSeconds(VpEcart))
        Outils.Fichier(VlDirs(1), "f.txt", New String("a"c, VpTaille2), CmT0)
        ' Traced from the data: a gap within the tolerance gives Equal, while a gap of 3 against a
        ' tolerance of 2 does not. A 1-hour offset makes a gap of 3599 s equal (within 2 s of
        ' 3600), while a gap of 0 becomes LessRecent. With the size criterion, the larger file is
        ' MostRecent whatever the dates.
        Options.VgSettings.Critere = VpCritere : Options.VgSettings.TimeOffset = VpOffset : Options.VgSettings.TimeTolerance = VpTolerance

        Comparer(VlDirs)

        Assert.Equal(VpEtat, Etat(1, "f.txt"))
        ' The array is indexed by the enum value. It relies on LessRecent, MostRecent, OnlyMe and
        ' Equal being 0 to 3, and gives the mirrored state on side 2, e.g. MostRecent on 1 maps to
        ' LessRecent on 2.
        Assert.Equal({clsFile.EgStatus.MostRecent, clsFile.EgStatus.LessRecent, clsFile.EgStatus.OnlyMe, clsFile.EgStatus.Equal}(VpEtat), Etat(2, "f.txt"))
        ' LessRecent on 1 means a copy from 2 to 1, and MostRecent means a copy from 1 to 2. Equal
        ' files appear in no section.
        Assert.Equal({Cm21, Cm12, "", ""}(VpEtat), Outils.Section(VmForm, "f.txt"))
    End Sub

    <Theory>
    <InlineData(False, clsFile.EgStatus.Equal)>
    <InlineData(True, clsFile.EgStatus.OnlyMe)>
    Public Sub Appariement_selon_la_casse(ByVal VpCasse As Boolean, ByVal VpEtat As clsFile.EgStatus)
        Dim VlDirs() As String = {Outils.Dossier(), Outils.Dossier()}
        ' The two paths differ only in case. Case-sensitive matching therefore leaves each file
        ' alone on its side (OnlyMe), while case-insensitive matching pairs them as Equal.
        Outils.Fichier(VlDirs(0), "A/x.txt", "a", CmT0) : Outils.Fichier(VlDirs(1), "a/X.TXT", "a", CmT0)
        Options.VgSettings.Casse = VpCasse

        Comparer(VlDirs)

        Assert.Equal({VpEtat, VpEtat}, {Etat(1, "A\x.txt"), Etat(2, "a\X.TXT")})
    End Sub

    'Section (BuildArrays, comme la synchronisation) des fichiers plus récent et seul, puis moins récent, d'un côté
    <Theory>
    <InlineData(1, clsFile.EgRule.Copy, Cm12, Cm21)>
    <InlineData(1, clsFile.EgRule.KeepLessRecent, Cm21, Cm12)>
    <InlineData(2, clsFile.EgRule.Copy, Cm21, Cm12)>
    <InlineData(2, clsFile.EgRule.KeepLessRecent, Cm12, Cm21)>
    <InlineData(1, clsFile.EgRule.Delete, Cm1, Cm1)>
    <InlineData(2, clsFile.EgRule.Delete, Cm2, Cm2)>
    <InlineData(1, clsFile.EgRule.DoNothing, "", "")>
    Public Sub Sens_des_actions_selon_regle_etat_et_cote(ByVal VpCote As Integer, ByVal VpRule As clsFile.EgRule, ByVal VpSection As String, ByVal VpSectionMoins As String)
        For Each VlEtat As clsFile.EgStatus In {clsFile.EgStatus.MostRecent, clsFile.EgStatus.OnlyMe, clsFile.EgStatus.LessRecent}
            ' The path is set to the state's name so that Section can find the report row for each
            ' entry.
            Liste(VpCote).Add(New clsFile With {.Path = VlEtat.ToString, .Etat = VlEtat, .Rule = VpRule})
        Next

        ' Calls the private ShowReport directly, so the report is built from the injected lists
        ' without any comparison.
        Outils.Appel(VmForm, "ShowReport")

        ' Copy sends the newer and lone files away from the given side and brings the older one
        ' in. KeepLessRecent reverses both directions. Delete puts all three under deletion on
        ' that side. DoNothing puts none of them in the report.
        Assert.Equal({VpSection, VpSection, VpSectionMoins}, {"MostRecent", "OnlyMe", "LessRecent"}.Select(Function(VlPath) Outils.Section(VmForm, VlPath)))
    End Sub

    <Theory>
    <InlineData(0, 5, "Aucun fichier n'a été détecté sur la source 1 :")>
    <InlineData(5, 0, "Aucun fichier n'a été détecté sur la source 2 :")>
    <InlineData(100, 9, "détecté sur la source 1 que sur la source 2 :")>
    <InlineData(9, 100, "détecté sur la source 2 que sur la source 1 :")>
    <InlineData(100, 10, "")>
    Public Sub CheckSources_demande_si_une_source_est_vide_ou_dix_fois_plus_petite(ByVal Vp1 As Integer, ByVal Vp2 As Integer, ByVal VpQuestion As String)
        Dim VlVues As Integer = Outils.VgMessages.Count
        ' A Yes is queued whether or not a question will come.
        Outils.Repondre(Outils.Bouton(DialogResult.Yes))

        ' Traced cases: a zero count triggers a question, as does 100 against 9, which is more
        ' than ten times smaller. 100 against 10 does not.
        Assert.True(clsModule.CheckSources(VmForm, Vp1, Vp2))

        'Sans question, la réponse prévue sert à une boîte vide
        If Outils.VgMessages.Count = VlVues Then clsModule.ShowInformation("")
        Assert.Equal(VlVues + 1, Outils.VgMessages.Count)
        Assert.Contains(VpQuestion, Outils.VgMessages.Last)
        ' An empty last message is accepted only in the no-question case.
        Assert.Equal(VpQuestion = "", Outils.VgMessages.Last = "")
    End Sub

    <Fact>
    Public Sub Comparaison_arretee_par_refus_ou_par_Annuler()
        Dim VlDirs() As String = Sources(), VlTvw As TreeView = Outils.Champ(VmForm, "tvwDirectory")
        ' Two refusals are queued: one for the empty-source question and one for the box that
        ' follows it, checked as the second-to-last message.
        Outils.Repondre(Outils.Bouton(DialogResult.No), Outils.Bouton(DialogResult.No))
        Comparer({VlDirs(0), Outils.Dossier()})
        Assert.StartsWith("Aucun fichier n'a été détecté sur la source 2", Outils.VgMessages(Outils.VgMessages.Count - 2))
        Assert.Equal(0, VlTvw.Nodes.Count)

        'Annuler dès que la barre de progression de la lecture paraît
        Dim VlBar As Control = Outils.Champ(VmForm, "prgAvance")
        ' The handler removes itself before clicking Cancel, so the click happens only once, the
        ' first time the progress bar becomes visible.
        Dim VlAnnuler As EventHandler = Sub() If VlBar.Visible Then RemoveHandler VlBar.VisibleChanged, VlAnnuler : Outils.Cliquer(VmForm, "btCancel")
        AddHandler VlBar.VisibleChanged, VlAnnuler
        Comparer(VlDirs)
        Assert.Equal(0, VlTvw.Nodes.Count)
        ' After a cancelled comparison the tree stays empty and the synchronise menu stays
        ' disabled.
        Assert.False(DirectCast(Outils.Champ(VmForm, "mnuSynchro"), ToolStripItem).Enabled)
    End Sub
#End Region

End Class
