'Règle du fichier, règles de répertoire, actions immédiates
Public Class ReglesTests
    Inherits TestsFenetre

    Private ReadOnly VmD1 As Date = #1/1/2020#, VmD2 As Date = #1/2/2020#
    Private ReadOnly VmRoot1 As String = Outils.Dossier(), VmRoot2 As String = Outils.Dossier()
    Private VmForm As MainForm

    'Deux sources comparées : a plus récent sur 1, b égal, sub\c seul sur 1, sub\d plus récent sur 2, sub\e et g seuls sur 2, sub\deep\f seul sur 1
    Public Sub New()
        Outils.Fichier(VmRoot1, "a.txt", "1", VmD2) : Outils.Fichier(VmRoot2, "a.txt", "2", VmD1)
        Outils.Fichier(VmRoot1, "b.txt", "b", VmD1) : Outils.Fichier(VmRoot2, "b.txt", "b", VmD1)
        Outils.Fichier(VmRoot1, "sub/c.txt", "c", VmD1) : Outils.Fichier(VmRoot1, "sub/deep/f.txt", "f", VmD1)
        Outils.Fichier(VmRoot1, "sub/d.txt", "1", VmD1) : Outils.Fichier(VmRoot2, "sub/d.txt", "2", VmD2)
        Outils.Fichier(VmRoot2, "sub/e.txt", "e", VmD1) : Outils.Fichier(VmRoot2, "g.txt", "g", VmD1)
        VmForm = Outils.Demarrer()
        VmForm.cboSource1.Text = VmRoot1
        VmForm.cboSource2.Text = VmRoot2
        Outils.Cliquer(VmForm, "mnuCompare")
    End Sub

#Region "Outils"
    'Clic de l'utilisateur sur un noeud de l'arbre ("" = Racine)
    Private Function Noeud(ByVal VpPath As String) As TreeNode
        Dim VlTvw As TreeView = Outils.Champ(VmForm, "tvwDirectory"), VlNode As TreeNode = VlTvw.Nodes(0)
        For Each VlPart As String In VpPath.Split({"\"c}, StringSplitOptions.RemoveEmptyEntries)
            VlNode = VlNode.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = VlPart)
        Next
        VlTvw.SelectedNode = VlNode
        VmForm.tvwDirectoryAfterSelect(VlTvw, New TreeViewEventArgs(VlNode, TreeViewAction.ByMouse))
        Return VlNode
    End Function

    Private Function Liste() As ListView
        Return Outils.Champ(VmForm, "lvwFiles")
    End Function

    Private Function Regles() As String
        Dim VlCfg As String = Outils.VgDir & "/SyncMX.cfg"
        Return If(File.Exists(VlCfg), File.ReadAllText(VlCfg), "")
    End Function
#End Region

    <Fact>
    Public Sub Regle_du_fichier_rapport_et_regle_permanente()
        'Panneau Règle du fichier : la règle du fichier choisi est cochée
        Noeud("")
        Outils.Appel(VmForm, "BtRuleActivate", Nothing, Nothing)
        Liste.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "a.txt").Selected = True
        Assert.True(Outils.Champ(VmForm, "optMostRecent").Checked)
        Assert.Equal("Fichiers à copier de 1 vers 2", Outils.Section(VmForm, "a.txt"))

        'Une autre règle déplace le fichier dans le rapport
        Outils.Champ(VmForm, "optLessRecent").PerformClick()
        Assert.Equal("Fichiers à copier de 2 vers 1", Outils.Section(VmForm, "a.txt"))

        'Toujours utiliser cette action : la ligne de SyncMX.cfg vaut à la comparaison suivante, décocher la retire
        Outils.Champ(VmForm, "chkRulePermanent").Checked = True
        Assert.Contains("a.txt:KeepLessRecent", Regles())
        Outils.Cliquer(VmForm, "mnuCompare")
        Assert.Equal("Fichiers à copier de 2 vers 1", Outils.Section(VmForm, "a.txt"))

        Noeud("")
        Liste.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "a.txt").Selected = True
        Assert.True(Outils.Champ(VmForm, "chkRulePermanent").Checked)
        Outils.Champ(VmForm, "chkRulePermanent").Checked = False
        Assert.DoesNotContain("a.txt", Regles())
    End Sub

    <Fact>
    Public Sub Regles_globale_locale_et_permanente_de_repertoire()
        'Règle globale sur sub et ses sous-répertoires
        Noeud("sub")
        Outils.Repondre(Outils.Bouton(DialogResult.Yes))
        Outils.Cliquer(VmForm, "mnuDelete")
        Assert.Equal("Fichiers à supprimer sur 1", Outils.Section(VmForm, "sub\deep\f.txt"))
        Assert.Equal("Fichiers à supprimer sur 2", Outils.Section(VmForm, "sub\e.txt"))

        'Règle locale sur les fichiers listés
        Noeud("")
        Outils.Cliquer(VmForm, "mnuLLessRecent")
        Assert.Equal("Fichiers à copier de 2 vers 1", Outils.Section(VmForm, "a.txt"))

        'Règle permanente de répertoire : ligne <DIR>, appliquée à la comparaison suivante
        Noeud("sub")
        Outils.Repondre(Outils.Bouton(DialogResult.Yes), Outils.Bouton(DialogResult.OK))
        Outils.Cliquer(VmForm, "mnuDoNothingPermanent")
        Assert.Contains("<DIR>:sub\:DoNothing", Regles())
        Outils.Cliquer(VmForm, "mnuCompare")
        Assert.Equal("", Outils.Section(VmForm, "sub\c.txt"))
        Assert.Equal("Fichiers à copier de 1 vers 2", Outils.Section(VmForm, "a.txt"))
    End Sub

    <Fact>
    Public Sub Actions_immediates()
        'Dates égales : le fichier 1 prend la date du 2 (liste, puis arbre récursif)
        Noeud("")
        Outils.Cliquer(VmForm, "mnuEqualTicks")
        Assert.Equal(VmD1, File.GetLastWriteTimeUtc(VmRoot1 & "a.txt"))
        Assert.Equal(Color.Black, Liste.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "a.txt").ForeColor)
        Outils.Repondre(Outils.Bouton(DialogResult.Yes), Outils.Bouton(DialogResult.OK))
        Outils.Cliquer(VmForm, "mnuEqualTicksR")
        Assert.Equal(VmD2, File.GetLastWriteTimeUtc(VmRoot1 & "sub/d.txt"))

        'Orphelins datés de maintenant, puis le répertoire supprimé des deux côtés
        Noeud("sub")
        Outils.Cliquer(VmForm, "mnuForceNow")
        Assert.True(File.GetLastWriteTimeUtc(VmRoot1 & "sub/c.txt") > Date.UtcNow.AddMinutes(-1))
        Assert.True(File.GetLastWriteTimeUtc(VmRoot2 & "sub/e.txt") > Date.UtcNow.AddMinutes(-1))
        Outils.Repondre(Outils.Bouton(DialogResult.Yes))
        Outils.Cliquer(VmForm, "mnuDeleteDir")
        Assert.False(Directory.Exists(VmRoot1 & "sub") OrElse Directory.Exists(VmRoot2 & "sub"))
        Assert.Empty(Liste.Items)
        Assert.Equal("", Outils.Section(VmForm, "sub\c.txt"))

        'Fichiers listés supprimés des deux côtés
        Assert.Empty(Noeud("").Nodes)
        Assert.Equal("Fichiers à copier de 2 vers 1", Outils.Section(VmForm, "g.txt"))
        Outils.Repondre(Outils.Bouton(DialogResult.Yes))
        Outils.Cliquer(VmForm, "mnuDeleteFiles")
        Assert.False(File.Exists(VmRoot1 & "a.txt") OrElse File.Exists(VmRoot2 & "a.txt") OrElse File.Exists(VmRoot2 & "g.txt"))
        Assert.Empty(Liste.Items)
        Assert.Equal("", Outils.Section(VmForm, "g.txt"))
    End Sub

    'La règle d'un fichier neuf : sa ligne de SyncMX.cfg, celle de son répertoire, sinon copie
    <Theory>
    <InlineData("sub\c.txt:Delete", clsFile.EgRule.Delete, True)>
    <InlineData("SUB\C.TXT:DoNothing", clsFile.EgRule.DoNothing, True)>
    <InlineData("<DIR>:sub\:KeepLessRecent", clsFile.EgRule.KeepLessRecent, True)>
    <InlineData("c.txt:Delete" & vbCrLf & "<DIR>:su\:Delete" & vbCrLf & "<DIR>:sub\deep\:Delete", clsFile.EgRule.Copy, False)>
    <InlineData(Nothing, clsFile.EgRule.Copy, False)>
    Public Sub Regle_du_fichier_lue_dans_SyncMX_cfg(ByVal VpCfg As String, ByVal VpRule As clsFile.EgRule, ByVal VpPermanent As Boolean)
        If VpCfg IsNot Nothing Then File.WriteAllText(Outils.VgDir & "/SyncMX.cfg", VpCfg & vbCrLf)

        Dim VlFile As New clsFile(New FileInfo(VmRoot1 & "sub/c.txt"), VmRoot1)

        Assert.Equal(VpRule, VlFile.Rule)
        Assert.Equal(VpPermanent, VlFile.RulePermanent)
    End Sub

    'Décocher ne retire que la ligne du fichier : les autres fichiers et les règles de répertoire restent
    <Fact>
    Public Sub Retrait_d_une_regle_permanente()
        File.WriteAllText(Outils.VgDir & "/SyncMX.cfg", "a.txt:Delete" & vbCrLf & "<DIR>:sub\:DoNothing" & vbCrLf & "b.txt:KeepLessRecent" & vbCrLf & "a.txt:Copy" & vbCrLf)

        clsModule.RemoveFromPermanentRules("a.txt")
        clsModule.RemoveFromPermanentRules("sub\c.txt")

        Assert.Equal(clsFile.EgRule.Unknown, clsModule.GetProperRule("a.txt"))
        Assert.Equal(clsFile.EgRule.KeepLessRecent, clsModule.GetProperRule("b.txt"))
        Assert.Equal(clsFile.EgRule.DoNothing, clsModule.GetProperRule("sub\c.txt"))
    End Sub

End Class
