'Grille du rapport, doublons, Explorer, sauvegarde différentielle
Public Class RapportTests
    Inherits TestsFenetre

    ''' <summary>
    ''' Fixed UTC base date for every generated file, so that each comparison sees the same
    ''' timestamps on every run; Source shifts from it by whole days.
    ''' </summary>
    Private Shared ReadOnly VmDate As New Date(2020, 1, 1, 10, 0, 0, DateTimeKind.Utc)
    ''' <summary>
    ''' VmGrid is declared as Object, so members such as RowsCount, Font and the indexer are
    ''' late-bound.
    ''' </summary>
    Private VmForm As MainForm, VmGrid As Object, VmTree As TreeView

    Public Sub New()
        ' The constructor runs once per test, so each test starts its own form and fetches the
        ' report grid and folder tree through Outils.Champ.
        VmForm = Outils.Demarrer()
        VmGrid = Outils.Champ(VmForm, "grdReport")
        VmTree = Outils.Champ(VmForm, "tvwDirectory")
    End Sub

    'Une source : "chemin" (1 octet) ou "chemin=taille", datés VmDate + VpDays ("eq..." : VmDate)
    Private Shared Function Source(ByVal VpDays As Integer, ParamArray VpFiles() As String) As String
        Dim VlRoot As String = Outils.Dossier()
        For Each VlFile As String In VpFiles
            ' Appending "=1" supplies the default size: "k.txt" becomes {"k.txt","1"}, while
            ' "k1.txt=12288" becomes {"k1.txt","12288","1"}, where the extra part is ignored.
            Dim VlPart() As String = (VlFile & "=1").Split("="c)
            ' The size string is converted implicitly to the character count. A path starting with
            ' "eq" keeps VmDate whatever VpDays is, so it is equal on both sources; other files
            ' are shifted by VpDays.
            Outils.Fichier(VlRoot, VlPart(0), New String("x"c, VlPart(1)), VmDate.AddDays(If(VlFile.StartsWith("eq"), 0, VpDays)))
        Next
        Return VlRoot
    End Function

    Private Sub Comparer(ByVal VpS1 As String, ByVal VpS2 As String)
        VmForm.cboSource1.Text = VpS1
        VmForm.cboSource2.Text = VpS2
        ' Both combo texts must be set before the compare menu runs, because the compare reads
        ' them.
        Outils.Cliquer(VmForm, "mnuCompare")
    End Sub

    Private Shared Function Noms(ByVal VpDir As String) As IEnumerable(Of String)
        ' Only top-level files are listed, and they are sorted by name so that assertions can
        ' compare ordered sequences.
        Return Directory.GetFiles(VpDir).Select(Function(VlF) Path.GetFileName(VlF)).OrderBy(Function(VlN) VlN)
    End Function

    'Textes de la première colonne de la grille
    Private Function Colonne() As List(Of String)
        ' The "?." plus Convert.ToString turns an empty cell into "", so the list always has one
        ' entry per grid row.
        Return Enumerable.Range(0, VmGrid.RowsCount).Select(Function(VlR) Convert.ToString(VmGrid(VlR, 0)?.Value)).ToList
    End Function

    'OnMouseUp... au milieu d'une cellule (ligne : numéro ou texte)
    Private Sub Souris(ByVal VpEvent As String, ByVal VpRow As Object, Optional ByVal VpCol As Integer = 0, Optional ByVal VpButton As MouseButtons = MouseButtons.Left)
        ' The row height mirrors the grid's layout, and Y is the middle of the row: with VlH = 20,
        ' row 3 gives y = 70.
        Dim VlH As Integer = Math.Max(VmGrid.Font.Height + 4, VmGrid.AutoSizeMinHeight)
        ' X is the sum of the widths of the columns left of VpCol, plus 2, so the point falls just
        ' inside that column; for VpCol = 0 this is x = 2.
        Dim VlWidths() As Integer = Outils.Champ(VmGrid, "VmWidths")
        ' A text row is resolved through the first column, so a name must match the grid text
        ' exactly, with backslashes.
        If TypeOf VpRow Is String Then VpRow = Colonne.IndexOf(VpRow)
        Outils.Appel(VmGrid, VpEvent, New MouseEventArgs(VpButton, 1, VlWidths.Take(VpCol).Sum + 2, VpRow * VlH + VlH \ 2, 0))
        ' Lets the form process what the mouse event posted (selection, context menu) before the
        ' caller asserts.
        Application.DoEvents()
    End Sub

    'Ctrl tenu ou non pour Control.ModifierKeys (pilote X11 de Mono)
    Private Shared Sub Ctrl(ByVal VpDown As Boolean)
        ' Control.ModifierKeys under Mono's X11 driver reads this static, non-public keyboard
        ' object, so its state table is edited directly.
        Dim VlKeyboard As Object = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUIX11").GetField("Keyboard", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing)
        ' Entry 17 is the Control virtual-key code (0x11); the high bit &H80 marks it as held
        ' down, and 0 marks it as released.
        Outils.Champ(VlKeyboard, "key_state_table")(17) = If(VpDown, &H80, 0)
    End Sub

    'Lignes écrites sur la sortie standard pendant l'action (Shell32)
    Private Shared Function Sortie(ByVal VpAction As Action) As String()
        Dim VlOld As TextWriter = Console.Out, VlOut As New StringWriter
        ' Console.Out is swapped only for the duration of the action, and the previous writer is
        ' put back afterwards.
        Console.SetOut(VlOut) : VpAction() : Console.SetOut(VlOld)
        ' Empty entries are dropped, so the trailing line feed does not produce an extra empty
        ' line.
        Return VlOut.ToString.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    Private Function Noeud(ByVal VpText As String) As TreeNode
        ' Searches only the direct children of the root node; First throws if no child has that
        ' text.
        Return VmTree.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(VlN) VlN.Text = VpText)
    End Function

    'La prochaine question reçoit Oui
    Private Shared Sub Oui()
        ' Queues a Yes answer for the next confirmation box; call it before the menu that asks.
        Outils.Repondre(Outils.Bouton(DialogResult.Yes))
    End Sub

    'Dossier et fichier choisis dans l'arbre et la liste
    Private Function Choisi() As String
        ' The tree uses folder names and the list uses file names, so the result uses "/" while
        ' grid rows use "\".
        Return VmTree.SelectedNode.Text & "/" & Outils.Champ(VmForm, "lvwFiles").SelectedItems(0).Text
    End Function

    <Fact>
    Public Sub Grille_double_clic_et_menu()
        ' S1 is dated one day later; a/k and c/n exist only on 1, and c/m and c/p only on 2.
        Dim VlS1 As String = Source(1, "a/k.txt", "c/n.txt"), VlS2 As String = Source(0, "c/m.txt", "c/p.txt")
        ' When run, the script creates "<its own path>.lance", which shows that the copy on each
        ' side was executed.
        Dim VlScript As String = "#!/bin/sh" & vbLf & "touch ""$0.lance""" & vbLf
        Outils.Fichier(VlS1, "a/r.sh", VlScript, VmDate.AddDays(1))
        Outils.Fichier(VlS2, "a/r.sh", VlScript, VmDate)
        ' WaitForExit makes both scripts executable before the compare lists them.
        Process.Start("chmod", "+x " & VlS1 & "a/r.sh " & VlS2 & "a/r.sh").WaitForExit()
        Comparer(VlS1, VlS2)

        ' A double-click on a report row selects its folder in the tree and its file in the list.
        Souris("OnMouseDoubleClick", "c\m.txt")
        Assert.Equal("c/m.txt", Choisi())
        Souris("OnMouseDown", "a\k.txt")
        ' Only one row is selected after this Down/Up pair, so "delete selection" must stay
        ' disabled.
        Souris("OnMouseUp", "a\k.txt", 0, MouseButtons.Right)
        Assert.False(Outils.Champ(VmForm, "mnuCDelSel").Enabled)
        Outils.Cliquer(VmForm, "mnuToRep")
        Assert.Equal("a/k.txt", Choisi())

        'Exécuter puis supprimer le fichier, sur les deux sources
        Souris("OnMouseUp", "a\r.sh", 0, MouseButtons.Right)
        Outils.Cliquer(VmForm, "mnuContextRun")
        ' The run is asynchronous, so the test polls for up to 10 s until both markers exist.
        Assert.True(Threading.SpinWait.SpinUntil(Function() File.Exists(VlS1 & "a/r.sh.lance") AndAlso File.Exists(VlS2 & "a/r.sh.lance"), 10000))
        Oui()
        Outils.Cliquer(VmForm, "mnuCDel")
        ' The context delete removes the file from both sources.
        Assert.False(File.Exists(VlS1 & "a/r.sh") OrElse File.Exists(VlS2 & "a/r.sh"))

        'Supprimer la sélection : deux lignes choisies (clic, Ctrl+clic)
        Souris("OnMouseDown", "c\m.txt")
        ' Ctrl is held only around the second press, so the click adds c\n to the selection
        ' instead of replacing it; releasing it keeps later clicks plain.
        Ctrl(True) : Souris("OnMouseDown", "c\n.txt") : Ctrl(False)
        Souris("OnMouseUp", "c\n.txt", 0, MouseButtons.Right)
        Assert.True(Outils.Champ(VmForm, "mnuCDelSel").Enabled)
        Oui()
        Outils.Cliquer(VmForm, "mnuCDelSel")
        ' n.txt is deleted from S1 and m.txt from S2, leaving only p.txt across both c folders.
        Assert.Equal({"p.txt"}, Noms(VlS1 & "c").Concat(Noms(VlS2 & "c")))
        ' Only file rows contain a backslash, so section titles are filtered out.
        Assert.Equal({"a\k.txt", "c\p.txt"}, Colonne.Where(Function(VlT) VlT.Contains("\")))
    End Sub

    <Fact>
    Public Sub Supprimer_les_fichiers_a_copier_1_vers_2_et_2_vers_1()
        Dim VlS1 As String = Source(1, "eq.txt", "k.txt", "r.txt", "q.txt"), VlS2 As String = Source(0, "eq.txt", "r.txt", "q.txt", "m.txt")
        ' q.txt becomes older on 1 (VmDate - 1 against VmDate), so it goes to the 2→1 section;
        ' r.txt (+1 day on 1) goes to 1→2.
        File.SetLastWriteTimeUtc(VlS1 & "q.txt", VmDate.AddDays(-1))
        Comparer(VlS1, VlS2)

        Oui()
        ' Deletes on source 1 the files listed for 1→2, namely k (only on 1) and r (newer on 1);
        ' source 2 keeps its 4 files.
        Outils.Cliquer(VmForm, "mnuCDelAll12")
        Assert.Equal({"eq.txt", "q.txt"}, Noms(VlS1))
        Assert.Equal(4, Noms(VlS2).Count)
        ' With the 1→2 section now empty, the 2→1 title moves up to row 3, right after the first
        ' title.
        Assert.Equal(3, Colonne.IndexOf("Fichiers à copier de 2 vers 1"))
        Oui()
        ' Deletes on source 2 the 2→1 files q (newer on 2) and m (only on 2).
        Outils.Cliquer(VmForm, "mnuCDelAll21")
        Assert.Equal({"eq.txt", "r.txt"}, Noms(VlS2))
        Assert.Equal(2, Noms(VlS1).Count)
    End Sub

    'Chaque section triée entre ses titres (ligne 2 : le premier)
    Private Shared Function Trie(ByVal VpCol As List(Of String), ByVal VpDesc As Boolean) As List(Of String)
        ' Row 2 is the first title, so the first section's rows start at 3.
        Dim VlOut As New List(Of String)(VpCol), VlStart As Integer = 3
        ' The loop runs up to Count inclusive, so the last section is closed at the end of the
        ' list.
        For VlI As Integer = 3 To VpCol.Count
            If VlI = VpCol.Count OrElse VpCol(VlI).StartsWith("Fichiers à") Then
                ' Example: titles at rows 2 and 5 sort rows 3–4 (count 2), and the next section
                ' then starts at 6; an empty section sorts a count of 0.
                VlOut.Sort(VlStart, VlI - VlStart, StringComparer.CurrentCultureIgnoreCase)
                ' Descending order is the ascending order reversed within the same range.
                If VpDesc Then VlOut.Reverse(VlStart, VlI - VlStart)
                VlStart = VlI + 1
            End If
        Next
        Return VlOut
    End Function

    <Theory>
    <InlineData(2, 3, 2, 2)>
    <InlineData(0, 2, 0, 3)>
    <InlineData(3, 0, 2, 0)>
    Public Sub Tri_par_nom_de_chaque_section(ByVal Vp12 As Integer, ByVal Vp21 As Integer, ByVal VpDel1 As Integer, ByVal VpDel2 As Integer)
        'Les fichiers "d..." sont à supprimer (règle permanente de dossier)
        File.WriteAllText(Outils.VgDir & "/SyncMX.cfg", "<DIR>:d:Delete" & vbLf)
        ' For example, ("k", 2) gives k1.txt and k2.txt.
        Dim VlNoms = Function(VpPrefix As String, VpCount As Integer) Enumerable.Range(1, VpCount).Select(Function(VlI) VpPrefix & VlI & ".txt")
        Comparer(Source(0, VlNoms("k", Vp12).Concat(VlNoms("d", VpDel1)).Concat({"eq.txt"}).ToArray),
                 Source(0, VlNoms("m", Vp21).Concat(VlNoms("dz", VpDel2)).Concat({"eq.txt"}).ToArray))
        Dim VlAvant As List(Of String) = Colonne()
        ' Six rows come on top of one row per file; with (2,3,2,2) that is 15 rows.
        Assert.Equal(Vp12 + Vp21 + VpDel1 + VpDel2 + 6, VlAvant.Count)

        ' A click on row 0, the header, of column 0 sorts each section by name; a second click
        ' reverses the order.
        Souris("OnMouseClick", 0)
        Assert.Equal(Trie(VlAvant, False), Colonne())
        Souris("OnMouseClick", 0)
        Assert.Equal(Trie(VlAvant, True), Colonne())
    End Sub

    <Fact>
    Public Sub Tri_par_taille_et_inversion()
        ' The k files exist only on source 1, so they fill rows 3–5 of the first section, with
        ' sizes 12288, 1024 and 3072.
        Comparer(Source(0, "eq.txt", "k1.txt=12288", "k2.txt=1024", "k3.txt=3072"), Source(0, "eq.txt"))
        Dim VlSection = Function() Colonne.Skip(3).Take(3)

        ' Column 1 is the size column: ascending gives 1024, 3072, 12288, that is k2, k3, k1.
        Souris("OnMouseClick", 0, 1)
        Assert.Equal({"k2.txt", "k3.txt", "k1.txt"}, VlSection())
        Souris("OnMouseClick", 0, 1)
        Assert.Equal({"k1.txt", "k3.txt", "k2.txt"}, VlSection())
    End Sub

    <Fact>
    Public Sub Doublons_de_la_source_1()
        Dim VlS1 As String = Source(0, "a/x.txt", "b/x.txt", "e/u.txt")
        VmForm.cboSource1.Text = VlS1
        Outils.Cliquer(VmForm, "mnuDoublons1")

        ' In duplicate mode, the grid and tree are usable but synchronisation is off, since only
        ' one source is involved.
        Assert.Equal({True, True, False}, {CBool(VmGrid.Enabled), VmTree.Enabled, CBool(Outils.Champ(VmForm, "mnuSynchro").Enabled)})
        ' Folders a and b hold a copy of x.txt and get image 2; e holds no duplicate and keeps
        ' image 0.
        Assert.Equal({2, 2, 0}, {Noeud("a").ImageIndex, Noeud("b").ImageIndex, Noeud("e").ImageIndex})
        ' A right click on row 3 opens cmnuGrd2, with one item per folder that holds the
        ' duplicate.
        Souris("OnMouseUp", 3, 0, MouseButtons.Right)
        Dim VlItems = DirectCast(Outils.Champ(VmForm, "cmnuGrd2"), ContextMenuStrip).Items.Cast(Of ToolStripMenuItem).OrderBy(Function(VlI) VlI.Text).ToList
        Assert.Equal({"a\", "b\"}, VlItems.Select(Function(VlI) VlI.Text))
        ' Clicking a folder item prints its Explorer line: the root without its trailing "/",
        ' followed by "\a\".
        Assert.Equal({"Explorer : " & VlS1.TrimEnd("/"c) & "\a\"}, Sortie(Sub() VlItems(0).PerformClick()))
        ' The first sub-item of b\ navigates to that copy; the second, after a Yes, deletes only
        ' that copy.
        VlItems(1).DropDownItems(0).PerformClick()
        Assert.Equal("b/x.txt", Choisi())
        Oui()
        VlItems(1).DropDownItems(1).PerformClick()
        Assert.Equal({False, True}, {File.Exists(VlS1 & "b/x.txt"), File.Exists(VlS1 & "a/x.txt")})
    End Sub

    <Theory>
    <InlineData(True, "2", "a\x.txt|b\x.txt;a\z.txt|c\z.txt;b\z.txt|d\z.txt")>
    <InlineData(False, "2;4", "a\x.txt|b\x.txt;a\y.txt|c\y.txt;a\z.txt|b\z.txt|c\z.txt|d\z.txt")>
    Public Sub Groupes_de_doublons_selon_MatchSize(ByVal VpMatchSize As Boolean, ByVal VpTailles As String, ByVal VpGroupes As String)
        ' Sizes: x 10/10, y 5/7, and z 1 in a and c, 2 in b and d.
        VmForm.cboSource1.Text = Source(0, "a/x.txt=10", "b/x.txt=10", "a/y.txt=5", "c/y.txt=7", "a/z.txt=1", "b/z.txt=2", "c/z.txt=1", "d/z.txt=2")
        ' With MatchSize, the groups are x, z(a,c) and z(b,d), all of two files, and y is
        ' excluded; without it, the groups are x(2), y(2) and z(4), giving "2;4".
        Options.VgSettings.MatchSize = VpMatchSize
        Outils.Cliquer(VmForm, "mnuDoublons1")

        Assert.Equal(VpTailles.Split(";"c).Select(Function(VlN) "Groupes de " & VlN & " éléments"), Colonne.Where(Function(VlT) VlT.StartsWith("Groupes")))
        ' Duplicate rows carry a clsDoublon tag; paths are sorted within each group and groups are
        ' sorted so that the order does not matter.
        Assert.Equal(VpGroupes.Split(";"c), Enumerable.Range(0, VmGrid.RowsCount).Select(Function(VlR) VmGrid(VlR, 0).Tag).OfType(Of clsDoublon).
                     Select(Function(VlD) String.Join("|", VlD.Groupe.Cast(Of clsFile).Select(Function(VlF) VlF.Path).OrderBy(Function(VlP) VlP))).OrderBy(Function(VlG) VlG))
    End Sub

    <Fact>
    Public Sub Explorer_le_dossier_choisi()
        Comparer(Source(1, "a/f.txt"), Source(0, "a/f.txt"))
        VmTree.SelectedNode = Noeud("a")
        ' Combo texts end with "/", so each expected line is the root followed by "a\".
        Dim VlS1 As String = "Explorer : " & VmForm.cboSource1.Text & "a\", VlS2 As String = "Explorer : " & VmForm.cboSource2.Text & "a\"

        ' Explore1 and Explore2 print one line each, and ExploreBoth prints both lines in source
        ' order.
        Assert.Equal({VlS1, VlS2, VlS1, VlS2}, Sortie(Sub() Array.ForEach({"mnuExplore1", "mnuExplore2", "mnuExploreBoth"}, Sub(VlM) Outils.Cliquer(VmForm, VlM))))
    End Sub

    'Sauvegarde par le menu vers VpOut (ou un dossier neuf) choisi dans dlgBrowse ; VpReponses réponses OK
    Private Function Sauver(ByVal VpMenu As String, ByVal VpReponses As Integer, Optional ByVal VpOut As String = Nothing) As String
        ' The binary If keeps VpOut unless it is Nothing, in which case a new folder is used.
        Dim VlOut As String = If(VpOut, Outils.Dossier())
        ' Presets the browse dialog, so an OK answer selects VlOut.
        Outils.Champ(VmForm, "dlgBrowse").SelectedPath = VlOut
        ' Cleared so that the assertions see only the messages of this backup.
        Outils.VgMessages.Clear()
        Outils.Repondre(Enumerable.Repeat(Outils.Bouton(DialogResult.OK), VpReponses).ToArray)
        Outils.Cliquer(VmForm, VpMenu)
        Return VlOut
    End Function

    <Fact>
    Public Sub Sauvegarde_differentielle_de_la_source_1()
        ' The root with its slashes removed names the .xml and .zip files of this source.
        Dim VlS1 As String = Source(0, "keep.txt", "chg.txt", "sub/old.txt"), VlName As String = VlS1.Replace("/", "")
        Comparer(VlS1, Source(0, "keep.txt", "chg.txt", "sub/old.txt"))
        ' Added after the compare, so gros.txt is absent from the first fingerprint and enters the
        ' first backup, which makes that backup larger.
        Outils.Fichier(VlS1, "gros.txt", New String("x"c, 9999), VmDate)
        Dim VlOut As String = Sauver("mnuSauvDiffCur", 2)

        'Nouvelle empreinte ; une sauvegarde plus petite remplace la première
        Outils.Cliquer(VmForm, "mnuCompare")
        ' chg.txt is modified, sub/new.txt is added and sub/old.txt is removed relative to the
        ' fingerprint just taken.
        Outils.Fichier(VlS1, "chg.txt", "changé", VmDate.AddDays(1))
        Outils.Fichier(VlS1, "sub/new.txt", "nouveau", VmDate.AddDays(2))
        File.Delete(VlS1 & "sub/old.txt")
        VmForm.cboSource2.Text = ""  'la source 2 ne sert pas à la sauvegarde
        Sauver("mnuSauvDiffCur", 2, VlOut)
        Assert.Equal({"Terminé !"}, Outils.VgMessages)
        ' The .xml copied to the output is identical to the fingerprint kept under the user's
        ' Personal/SyncMX folder.
        Assert.Equal(File.ReadAllText(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "/SyncMX/" & VlName & ".xml"), File.ReadAllText(VlOut & VlName & ".xml"))
        Using VlZip = SharpCompress.Archives.Zip.ZipArchive.Open(VlOut & VlName & ".zip")
            ' Only changed and new files are archived; keep.txt, gros.txt and the deleted old.txt
            ' are not.
            Assert.Equal({"chg.txt", "sub/new.txt"}, VlZip.Entries.Select(Function(VlE) VlE.Key).OrderBy(Function(VlK) VlK))
            For Each VlEntry In VlZip.Entries
                ' Entries are stored uncompressed, with their modification time and content
                ' preserved.
                Assert.Equal(SharpCompress.Common.CompressionType.None, VlEntry.CompressionType)
                Assert.Equal(File.GetLastWriteTime(VlS1 & VlEntry.Key), VlEntry.LastModifiedTime.Value)
                Assert.Equal(File.ReadAllText(VlS1 & VlEntry.Key), New StreamReader(VlEntry.OpenEntryStream).ReadToEnd)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Tout_et_source_sans_empreinte()
        ' A and B get fingerprints from a compare, while C is never compared.
        Dim VlA As String = Source(0, "a.txt"), VlB As String = Source(0, "b.txt"), VlC As String = Source(0, "c.txt")
        Comparer(VlA, Source(0, "a.txt"))
        Comparer(VlB, Source(0, "b.txt"))
        VmForm.cboSource1.Text = VlC
        ' Three OK answers: one of them dismisses the "no fingerprint" message for C.
        Sauver("mnuSauvDiffCur", 3)
        Assert.Equal({"Aucun fichier d'empreinte trouvé...", "Terminé !"}, Outils.VgMessages)

        ' Backing up all sources walks the combo items: A and B produce .xml and .zip, while C is
        ' skipped with no message.
        VmForm.cboSource1.Items.AddRange({VlA, VlB, VlC})
        Dim VlOut As String = Sauver("mnuSauvDiffAll", 2)
        Assert.Equal({"Terminé !"}, Outils.VgMessages)
        Assert.Equal({VlA, VlB}.SelectMany(Function(VlD) {".xml", ".zip"}.Select(Function(VlX) VlD.Replace("/", "") & VlX)).OrderBy(Function(VlN) VlN), Noms(VlOut))
    End Sub
End Class
