Partial Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Required designer variable.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    ''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' This method is required for Windows Forms designer support.
    ''' Do not change the method contents inside the source code editor. The Forms designer might
    ''' not be able to load this method if it was changed manually.
    ''' </summary>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.status = New TD.SandBar.StatusBar
        Me.istatus = New TD.SandBar.StatusBarItem
        Me.imgRep = New System.Windows.Forms.ImageList(Me.components)
        Me.imgIcones = New System.Windows.Forms.ImageList(Me.components)
        Me.dlgBrowse = New System.Windows.Forms.FolderBrowserDialog
        Me.prgAvance = New System.Windows.Forms.ProgressBar
        Me.helpProvider = New System.Windows.Forms.HelpProvider
        Me.chkMem = New System.Windows.Forms.CheckBox
        Me.cboSource2 = New TD.SandBar.FlatComboBox
        Me.cboSource1 = New TD.SandBar.FlatComboBox
        Me.tvwDirectory = New System.Windows.Forms.TreeView
        Me.imgDivers = New System.Windows.Forms.ImageList(Me.components)
        Me.mnu = New System.Windows.Forms.MenuStrip
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDeleteRecents = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDeleteLog = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCompare = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCompareChain = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSynchro = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSynchroT = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSynchroP = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDoublons = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDoublons1 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDoublons2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSauvDiff = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSauvDiffCur = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSauvDiffAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuOptions = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuUpdates = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuTopics = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuTvw = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuRules = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDoNothing = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMostRecent = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLessRecent = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuImmediate2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDeleteDir = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEqualTicksR = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRulePermanent = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDoNothingPermanent = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMostRecentPermanent = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLessRecentPermanent = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDeletePermanent = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExplore = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExplore1 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExplore2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExploreBoth = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuLvw = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuShow = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRecentOn1 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRecentOn2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNewOn1 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNewOn2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEquals = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuCheckAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCheckNone = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLRules = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLDoNothing = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLMostRecent = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLLessRecent = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuImmediate = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEqualTicks = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuForceNow = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDeleteFiles = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuGrd = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuToRep = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuContextRun = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuCDel = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCDelSel = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCDelAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCDelAll12 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCDelAll21 = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuGrd2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.toolStrip = New System.Windows.Forms.ToolStrip
        Me.btCompare = New System.Windows.Forms.ToolStripButton
        Me.btCompareChain = New System.Windows.Forms.ToolStripButton
        Me.btCancel = New System.Windows.Forms.ToolStripButton
        Me.btSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.btSynchroT = New System.Windows.Forms.ToolStripButton
        Me.btSynchroP = New System.Windows.Forms.ToolStripButton
        Me.btUpdate = New System.Windows.Forms.ToolStripButton
        Me.splitContainer1 = New System.Windows.Forms.SplitContainer
        Me.cbarSources = New TD.SandBar.ContainerBar
        Me.pnlSources = New TD.SandBar.ContainerBarClientPanel
        Me.label2 = New System.Windows.Forms.Label
        Me.label1 = New System.Windows.Forms.Label
        Me.splitContainer2 = New System.Windows.Forms.SplitContainer
        Me.cbarTvw = New TD.SandBar.ContainerBar
        Me.pnlTvw = New TD.SandBar.ContainerBarClientPanel
        Me.splitContainer3 = New System.Windows.Forms.SplitContainer
        Me.cbarLvw = New TD.SandBar.ContainerBar
        Me.pnlLvw = New TD.SandBar.ContainerBarClientPanel
        Me.lvwFiles = New System.Windows.Forms.ListView
        Me.headNom = New System.Windows.Forms.ColumnHeader
        Me.headDate1 = New System.Windows.Forms.ColumnHeader
        Me.headSize1 = New System.Windows.Forms.ColumnHeader
        Me.headDate2 = New System.Windows.Forms.ColumnHeader
        Me.headSize2 = New System.Windows.Forms.ColumnHeader
        Me.cbarActions = New TD.SandBar.ContainerBar
        Me.pnlActions = New TD.SandBar.ContainerBarClientPanel
        Me.grpRule = New System.Windows.Forms.GroupBox
        Me.chkRulePermanent = New System.Windows.Forms.CheckBox
        Me.optDelete = New System.Windows.Forms.RadioButton
        Me.optLessRecent = New System.Windows.Forms.RadioButton
        Me.optMostRecent = New System.Windows.Forms.RadioButton
        Me.optDoNothing = New System.Windows.Forms.RadioButton
        Me.grpLog = New System.Windows.Forms.GroupBox
        Me.txtLog = New System.Windows.Forms.TextBox
        Me.grpReport = New System.Windows.Forms.GroupBox
        Me.grdReport = New SourceGrid2.Grid
        Me.btRule = New TD.SandBar.ButtonItem
        Me.btReport = New TD.SandBar.ButtonItem
        Me.btLog = New TD.SandBar.ButtonItem
        Me.mnu.SuspendLayout()
        Me.cmnuTvw.SuspendLayout()
        Me.cmnuLvw.SuspendLayout()
        Me.cmnuGrd.SuspendLayout()
        Me.toolStrip.SuspendLayout()
        Me.splitContainer1.Panel1.SuspendLayout()
        Me.splitContainer1.Panel2.SuspendLayout()
        Me.splitContainer1.SuspendLayout()
        Me.cbarSources.SuspendLayout()
        Me.pnlSources.SuspendLayout()
        Me.splitContainer2.Panel1.SuspendLayout()
        Me.splitContainer2.Panel2.SuspendLayout()
        Me.splitContainer2.SuspendLayout()
        Me.cbarTvw.SuspendLayout()
        Me.pnlTvw.SuspendLayout()
        Me.splitContainer3.Panel1.SuspendLayout()
        Me.splitContainer3.Panel2.SuspendLayout()
        Me.splitContainer3.SuspendLayout()
        Me.cbarLvw.SuspendLayout()
        Me.pnlLvw.SuspendLayout()
        Me.cbarActions.SuspendLayout()
        Me.pnlActions.SuspendLayout()
        Me.grpRule.SuspendLayout()
        Me.grpLog.SuspendLayout()
        Me.grpReport.SuspendLayout()
        Me.SuspendLayout()
        '
        'status
        '
        Me.status.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.status.Guid = New System.Guid("23815b32-a480-4e99-b2e2-af6f97470896")
        Me.status.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.istatus})
        Me.status.Location = New System.Drawing.Point(0, 493)
        Me.status.Name = "status"
        Me.status.OwnerForm = Me
        Me.status.Size = New System.Drawing.Size(931, 19)
        Me.status.StretchItem = Me.istatus
        Me.status.TabIndex = 1
        Me.status.Text = "statusBar1"
        '
        'istatus
        '
        Me.istatus.Text = "Prêt"
        '
        'imgRep
        '
        Me.imgRep.ImageStream = CType(resources.GetObject("imgRep.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgRep.TransparentColor = System.Drawing.Color.Transparent
        Me.imgRep.Images.SetKeyName(0, "Folder.ico")
        Me.imgRep.Images.SetKeyName(1, "Folder2.ico")
        Me.imgRep.Images.SetKeyName(2, "Folder3.ico")
        '
        'imgIcones
        '
        Me.imgIcones.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.imgIcones.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgIcones.TransparentColor = System.Drawing.Color.Transparent
        '
        'prgAvance
        '
        Me.prgAvance.Location = New System.Drawing.Point(780, 495)
        Me.prgAvance.Name = "prgAvance"
        Me.prgAvance.Size = New System.Drawing.Size(135, 15)
        Me.prgAvance.TabIndex = 5
        Me.prgAvance.Value = 40
        Me.prgAvance.Visible = False
        '
        'helpProvider
        '
        Me.helpProvider.HelpNamespace = "F:\Programmation\VB .NET\SyncMX\Help\_tmphhp\SyncMX.chm"
        '
        'chkMem
        '
        Me.chkMem.AutoSize = True
        Me.chkMem.BackColor = System.Drawing.Color.Transparent
        Me.chkMem.Checked = True
        Me.chkMem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.helpProvider.SetHelpKeyword(Me.chkMem, "202")
        Me.helpProvider.SetHelpNavigator(Me.chkMem, System.Windows.Forms.HelpNavigator.TopicId)
        Me.helpProvider.SetHelpString(Me.chkMem, "")
        Me.chkMem.Location = New System.Drawing.Point(898, 24)
        Me.chkMem.Name = "chkMem"
        Me.helpProvider.SetShowHelp(Me.chkMem, True)
        Me.chkMem.Size = New System.Drawing.Size(15, 14)
        Me.chkMem.TabIndex = 6
        Me.chkMem.UseVisualStyleBackColor = False
        '
        'cboSource2
        '
        Me.cboSource2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cboSource2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboSource2.FormattingEnabled = True
        Me.helpProvider.SetHelpKeyword(Me.cboSource2, "201")
        Me.helpProvider.SetHelpNavigator(Me.cboSource2, System.Windows.Forms.HelpNavigator.TopicId)
        Me.helpProvider.SetHelpString(Me.cboSource2, "")
        Me.cboSource2.Items.AddRange(New Object() {"Sélectionner..."})
        Me.cboSource2.Location = New System.Drawing.Point(73, 34)
        Me.cboSource2.Name = "cboSource2"
        Me.helpProvider.SetShowHelp(Me.cboSource2, True)
        Me.cboSource2.Size = New System.Drawing.Size(818, 21)
        Me.cboSource2.TabIndex = 5
        Me.cboSource2.Text = " "
        AddHandler Me.cboSource2.SelectionChangeCommitted, AddressOf Me.CboSourceSelectionChangeCommitted
        AddHandler Me.cboSource2.Leave, AddressOf Me.CboSourceLeave
        '
        'cboSource1
        '
        Me.cboSource1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cboSource1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboSource1.FormattingEnabled = True
        Me.helpProvider.SetHelpKeyword(Me.cboSource1, "201")
        Me.helpProvider.SetHelpNavigator(Me.cboSource1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.helpProvider.SetHelpString(Me.cboSource1, "")
        Me.cboSource1.Items.AddRange(New Object() {"Sélectionner..."})
        Me.cboSource1.Location = New System.Drawing.Point(73, 7)
        Me.cboSource1.Name = "cboSource1"
        Me.helpProvider.SetShowHelp(Me.cboSource1, True)
        Me.cboSource1.Size = New System.Drawing.Size(818, 21)
        Me.cboSource1.TabIndex = 4
        Me.cboSource1.Text = " "
        AddHandler Me.cboSource1.SelectionChangeCommitted, AddressOf Me.CboSourceSelectionChangeCommitted
        AddHandler Me.cboSource1.Leave, AddressOf Me.CboSourceLeave
        '
        'tvwDirectory
        '
        Me.tvwDirectory.Dock = System.Windows.Forms.DockStyle.Fill
        Me.helpProvider.SetHelpKeyword(Me.tvwDirectory, "203")
        Me.helpProvider.SetHelpNavigator(Me.tvwDirectory, System.Windows.Forms.HelpNavigator.TopicId)
        Me.tvwDirectory.ImageIndex = 0
        Me.tvwDirectory.ImageList = Me.imgRep
        Me.tvwDirectory.Location = New System.Drawing.Point(0, 0)
        Me.tvwDirectory.Name = "tvwDirectory"
        Me.tvwDirectory.SelectedImageIndex = 0
        Me.helpProvider.SetShowHelp(Me.tvwDirectory, True)
        Me.tvwDirectory.Size = New System.Drawing.Size(282, 319)
        Me.tvwDirectory.TabIndex = 0
        AddHandler Me.tvwDirectory.MouseUp, AddressOf Me.TvwDirectoryMouseUp
        AddHandler Me.tvwDirectory.AfterSelect, AddressOf Me.tvwDirectoryAfterSelect
        '
        'imgDivers
        '
        Me.imgDivers.ImageStream = CType(resources.GetObject("imgDivers.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgDivers.TransparentColor = System.Drawing.Color.Transparent
        Me.imgDivers.Images.SetKeyName(0, "Open.ico")
        Me.imgDivers.Images.SetKeyName(1, "Del.ico")
        '
        'mnu
        '
        Me.mnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuTools, Me.mnuHelp})
        Me.mnu.Location = New System.Drawing.Point(0, 0)
        Me.mnu.Name = "mnu"
        Me.mnu.Size = New System.Drawing.Size(931, 24)
        Me.mnu.TabIndex = 6
        Me.mnu.Text = "menuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDeleteRecents, Me.mnuDeleteLog, Me.mnuSeparator1, Me.mnuExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(59, 20)
        Me.mnuFile.Text = "Fichiers"
        '
        'mnuDeleteRecents
        '
        Me.mnuDeleteRecents.Image = CType(resources.GetObject("mnuDeleteRecents.Image"), System.Drawing.Image)
        Me.mnuDeleteRecents.Name = "mnuDeleteRecents"
        Me.mnuDeleteRecents.Size = New System.Drawing.Size(221, 22)
        Me.mnuDeleteRecents.Text = "Effacer les listes déroulantes"
        AddHandler Me.mnuDeleteRecents.Click, AddressOf Me.MnuDeleteRecentsActivate
        '
        'mnuDeleteLog
        '
        Me.mnuDeleteLog.Image = CType(resources.GetObject("mnuDeleteLog.Image"), System.Drawing.Image)
        Me.mnuDeleteLog.Name = "mnuDeleteLog"
        Me.mnuDeleteLog.Size = New System.Drawing.Size(221, 22)
        Me.mnuDeleteLog.Text = "Effacer le journal"
        AddHandler Me.mnuDeleteLog.Click, AddressOf Me.MnuDeleteLogActivate
        '
        'mnuSeparator1
        '
        Me.mnuSeparator1.Name = "mnuSeparator1"
        Me.mnuSeparator1.Size = New System.Drawing.Size(218, 6)
        '
        'mnuExit
        '
        Me.mnuExit.Image = CType(resources.GetObject("mnuExit.Image"), System.Drawing.Image)
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(221, 22)
        Me.mnuExit.Text = "Quitter"
        AddHandler Me.mnuExit.Click, AddressOf Me.MnuExitActivate
        '
        'mnuTools
        '
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCompare, Me.mnuCompareChain, Me.mnuSynchro, Me.mnuDoublons, Me.mnuSauvDiff, Me.mnuSeparator2, Me.mnuOptions})
        Me.mnuTools.Name = "mnuTools"
        Me.mnuTools.Size = New System.Drawing.Size(50, 20)
        Me.mnuTools.Text = "Outils"
        '
        'mnuCompare
        '
        Me.mnuCompare.Image = CType(resources.GetObject("mnuCompare.Image"), System.Drawing.Image)
        Me.mnuCompare.Name = "mnuCompare"
        Me.mnuCompare.Size = New System.Drawing.Size(195, 22)
        Me.mnuCompare.Text = "Comparer"
        AddHandler Me.mnuCompare.Click, AddressOf Me.MnuCompareClick
        '
        'mnuCompareChain
        '
        Me.mnuCompareChain.Image = CType(resources.GetObject("mnuCompareChain.Image"), System.Drawing.Image)
        Me.mnuCompareChain.Name = "mnuCompareChain"
        Me.mnuCompareChain.Size = New System.Drawing.Size(195, 22)
        Me.mnuCompareChain.Text = "Comparer et enchaîner"
        AddHandler Me.mnuCompareChain.Click, AddressOf Me.MnuCompareChainClick
        '
        'mnuSynchro
        '
        Me.mnuSynchro.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSynchroT, Me.mnuSynchroP})
        Me.mnuSynchro.Enabled = False
        Me.mnuSynchro.Image = CType(resources.GetObject("mnuSynchro.Image"), System.Drawing.Image)
        Me.mnuSynchro.Name = "mnuSynchro"
        Me.mnuSynchro.Size = New System.Drawing.Size(195, 22)
        Me.mnuSynchro.Text = "Synchroniser"
        '
        'mnuSynchroT
        '
        Me.mnuSynchroT.Image = CType(resources.GetObject("mnuSynchroT.Image"), System.Drawing.Image)
        Me.mnuSynchroT.Name = "mnuSynchroT"
        Me.mnuSynchroT.Size = New System.Drawing.Size(144, 22)
        Me.mnuSynchroT.Text = "totalement"
        AddHandler Me.mnuSynchroT.Click, AddressOf Me.MnuSynchroTActivate
        '
        'mnuSynchroP
        '
        Me.mnuSynchroP.Image = CType(resources.GetObject("mnuSynchroP.Image"), System.Drawing.Image)
        Me.mnuSynchroP.Name = "mnuSynchroP"
        Me.mnuSynchroP.Size = New System.Drawing.Size(144, 22)
        Me.mnuSynchroP.Text = "partiellement"
        AddHandler Me.mnuSynchroP.Click, AddressOf Me.MnuSynchroPActivate
        '
        'mnuDoublons
        '
        Me.mnuDoublons.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDoublons1, Me.mnuDoublons2})
        Me.mnuDoublons.Image = CType(resources.GetObject("mnuDoublons.Image"), System.Drawing.Image)
        Me.mnuDoublons.Name = "mnuDoublons"
        Me.mnuDoublons.Size = New System.Drawing.Size(195, 22)
        Me.mnuDoublons.Text = "Recherche doublons..."
        '
        'mnuDoublons1
        '
        Me.mnuDoublons1.Name = "mnuDoublons1"
        Me.mnuDoublons1.Size = New System.Drawing.Size(119, 22)
        Me.mnuDoublons1.Text = "Source 1"
        AddHandler Me.mnuDoublons1.Click, AddressOf Me.MnuDoublons1Activate
        '
        'mnuDoublons2
        '
        Me.mnuDoublons2.Name = "mnuDoublons2"
        Me.mnuDoublons2.Size = New System.Drawing.Size(119, 22)
        Me.mnuDoublons2.Text = "Source 2"
        AddHandler Me.mnuDoublons2.Click, AddressOf Me.MnuDoublons2Activate
        '
        'mnuSauvDiff
        '
        Me.mnuSauvDiff.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSauvDiffCur, Me.mnuSauvDiffAll})
        Me.mnuSauvDiff.Image = CType(resources.GetObject("mnuSauvDiff.Image"), System.Drawing.Image)
        Me.mnuSauvDiff.Name = "mnuSauvDiff"
        Me.mnuSauvDiff.Size = New System.Drawing.Size(204, 22)
        Me.mnuSauvDiff.Text = "Sauvegarde différentielle"
        '
        'mnuSauvDiffCur
        '
        Me.mnuSauvDiffCur.Name = "mnuSauvDiffCur"
        Me.mnuSauvDiffCur.Size = New System.Drawing.Size(152, 22)
        Me.mnuSauvDiffCur.Text = "Source 1"
        AddHandler Me.mnuSauvDiffCur.Click, AddressOf Me.MnuSauvDiffCurClick
        '
        'mnuSauvDiffAll
        '
        Me.mnuSauvDiffAll.Name = "mnuSauvDiffAll"
        Me.mnuSauvDiffAll.Size = New System.Drawing.Size(152, 22)
        Me.mnuSauvDiffAll.Text = "Tout"
        AddHandler Me.mnuSauvDiffAll.Click, AddressOf Me.MnuSauvDiffAllClick
        '
        'mnuSeparator2
        '
        Me.mnuSeparator2.Name = "mnuSeparator2"
        Me.mnuSeparator2.Size = New System.Drawing.Size(192, 6)
        '
        'mnuOptions
        '
        Me.mnuOptions.Image = CType(resources.GetObject("mnuOptions.Image"), System.Drawing.Image)
        Me.mnuOptions.Name = "mnuOptions"
        Me.mnuOptions.Size = New System.Drawing.Size(195, 22)
        Me.mnuOptions.Text = "Options"
        AddHandler Me.mnuOptions.Click, AddressOf Me.MnuOptionsActivate
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUpdates, Me.mnuSeparator3, Me.mnuTopics, Me.mnuAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(24, 20)
        Me.mnuHelp.Text = "?"
        '
        'mnuUpdates
        '
        Me.mnuUpdates.Image = CType(resources.GetObject("mnuUpdates.Image"), System.Drawing.Image)
        Me.mnuUpdates.Name = "mnuUpdates"
        Me.mnuUpdates.Size = New System.Drawing.Size(194, 22)
        Me.mnuUpdates.Text = "Vérifier les mises à jour"
        AddHandler Me.mnuUpdates.Click, AddressOf Me.MnuUpdatesActivate
        '
        'mnuSeparator3
        '
        Me.mnuSeparator3.Name = "mnuSeparator3"
        Me.mnuSeparator3.Size = New System.Drawing.Size(191, 6)
        '
        'mnuTopics
        '
        Me.mnuTopics.Image = CType(resources.GetObject("mnuTopics.Image"), System.Drawing.Image)
        Me.mnuTopics.Name = "mnuTopics"
        Me.mnuTopics.Size = New System.Drawing.Size(194, 22)
        Me.mnuTopics.Text = "Aide"
        AddHandler Me.mnuTopics.Click, AddressOf Me.MnuTopicsActivate
        '
        'mnuAbout
        '
        Me.mnuAbout.Image = CType(resources.GetObject("mnuAbout.Image"), System.Drawing.Image)
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Size = New System.Drawing.Size(194, 22)
        Me.mnuAbout.Text = "A propos..."
        AddHandler Me.mnuAbout.Click, AddressOf Me.MnuAboutActivate
        '
        'cmnuTvw
        '
        Me.cmnuTvw.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRules, Me.mnuImmediate2, Me.mnuExplore})
        Me.cmnuTvw.Name = "cmnuTvw"
        Me.cmnuTvw.Size = New System.Drawing.Size(180, 70)
        '
        'mnuRules
        '
        Me.mnuRules.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDoNothing, Me.mnuMostRecent, Me.mnuLessRecent, Me.mnuDelete})
        Me.mnuRules.Image = CType(resources.GetObject("mnuRules.Image"), System.Drawing.Image)
        Me.mnuRules.Name = "mnuRules"
        Me.mnuRules.Size = New System.Drawing.Size(179, 22)
        Me.mnuRules.Text = "Règle globale"
        '
        'mnuDoNothing
        '
        Me.mnuDoNothing.Name = "mnuDoNothing"
        Me.mnuDoNothing.Size = New System.Drawing.Size(211, 22)
        Me.mnuDoNothing.Text = "Ne rien faire"
        AddHandler Me.mnuDoNothing.Click, AddressOf Me.MnuGlobalRule
        '
        'mnuMostRecent
        '
        Me.mnuMostRecent.Image = CType(resources.GetObject("mnuMostRecent.Image"), System.Drawing.Image)
        Me.mnuMostRecent.Name = "mnuMostRecent"
        Me.mnuMostRecent.Size = New System.Drawing.Size(211, 22)
        Me.mnuMostRecent.Text = "Dupliquer les plus récents"
        AddHandler Me.mnuMostRecent.Click, AddressOf Me.MnuGlobalRule
        '
        'mnuLessRecent
        '
        Me.mnuLessRecent.Image = CType(resources.GetObject("mnuLessRecent.Image"), System.Drawing.Image)
        Me.mnuLessRecent.Name = "mnuLessRecent"
        Me.mnuLessRecent.Size = New System.Drawing.Size(211, 22)
        Me.mnuLessRecent.Text = "Dupliquer les plus anciens"
        AddHandler Me.mnuLessRecent.Click, AddressOf Me.MnuGlobalRule
        '
        'mnuDelete
        '
        Me.mnuDelete.Image = CType(resources.GetObject("mnuDelete.Image"), System.Drawing.Image)
        Me.mnuDelete.Name = "mnuDelete"
        Me.mnuDelete.Size = New System.Drawing.Size(211, 22)
        Me.mnuDelete.Text = "Supprimer les fichiers"
        AddHandler Me.mnuDelete.Click, AddressOf Me.MnuGlobalRule
        '
        'mnuImmediate2
        '
        Me.mnuImmediate2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDeleteDir, Me.mnuEqualTicksR, Me.mnuRulePermanent})
        Me.mnuImmediate2.Name = "mnuImmediate2"
        Me.mnuImmediate2.Size = New System.Drawing.Size(179, 22)
        Me.mnuImmediate2.Text = "Actions immédiates"
        '
        'mnuDeleteDir
        '
        Me.mnuDeleteDir.Image = CType(resources.GetObject("mnuDeleteDir.Image"), System.Drawing.Image)
        Me.mnuDeleteDir.Name = "mnuDeleteDir"
        Me.mnuDeleteDir.Size = New System.Drawing.Size(210, 22)
        Me.mnuDeleteDir.Text = "Supprimer le répertoire"
        AddHandler Me.mnuDeleteDir.Click, AddressOf Me.MnuDeleteDirActivate
        '
        'mnuEqualTicksR
        '
        Me.mnuEqualTicksR.Image = CType(resources.GetObject("mnuEqualTicksR.Image"), System.Drawing.Image)
        Me.mnuEqualTicksR.Name = "mnuEqualTicksR"
        Me.mnuEqualTicksR.Size = New System.Drawing.Size(210, 22)
        Me.mnuEqualTicksR.Text = "Forcer dates égales"
        AddHandler Me.mnuEqualTicksR.Click, AddressOf Me.MnuEqualTicksRClick
        '
        'mnuRulePermanent
        '
        Me.mnuRulePermanent.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDoNothingPermanent, Me.mnuMostRecentPermanent, Me.mnuLessRecentPermanent, Me.mnuDeletePermanent})
        Me.mnuRulePermanent.Name = "mnuRulePermanent"
        Me.mnuRulePermanent.Size = New System.Drawing.Size(210, 22)
        Me.mnuRulePermanent.Text = "Toujours utiliser l'action..."
        '
        'mnuDoNothingPermanent
        '
        Me.mnuDoNothingPermanent.Name = "mnuDoNothingPermanent"
        Me.mnuDoNothingPermanent.Size = New System.Drawing.Size(211, 22)
        Me.mnuDoNothingPermanent.Text = "Ne rien faire"
        AddHandler Me.mnuDoNothingPermanent.Click, AddressOf Me.MnuPermanentRuleClick
        '
        'mnuMostRecentPermanent
        '
        Me.mnuMostRecentPermanent.Image = CType(resources.GetObject("mnuMostRecentPermanent.Image"), System.Drawing.Image)
        Me.mnuMostRecentPermanent.Name = "mnuMostRecentPermanent"
        Me.mnuMostRecentPermanent.Size = New System.Drawing.Size(211, 22)
        Me.mnuMostRecentPermanent.Text = "Dupliquer les plus récents"
        AddHandler Me.mnuMostRecentPermanent.Click, AddressOf Me.MnuPermanentRuleClick
        '
        'mnuLessRecentPermanent
        '
        Me.mnuLessRecentPermanent.Image = CType(resources.GetObject("mnuLessRecentPermanent.Image"), System.Drawing.Image)
        Me.mnuLessRecentPermanent.Name = "mnuLessRecentPermanent"
        Me.mnuLessRecentPermanent.Size = New System.Drawing.Size(211, 22)
        Me.mnuLessRecentPermanent.Text = "Dupliquer les plus anciens"
        AddHandler Me.mnuLessRecentPermanent.Click, AddressOf Me.MnuPermanentRuleClick
        '
        'mnuDeletePermanent
        '
        Me.mnuDeletePermanent.Image = CType(resources.GetObject("mnuDeletePermanent.Image"), System.Drawing.Image)
        Me.mnuDeletePermanent.Name = "mnuDeletePermanent"
        Me.mnuDeletePermanent.Size = New System.Drawing.Size(211, 22)
        Me.mnuDeletePermanent.Text = "Supprimer les fichiers"
        AddHandler Me.mnuDeletePermanent.Click, AddressOf Me.MnuPermanentRuleClick
        '
        'mnuExplore
        '
        Me.mnuExplore.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExplore1, Me.mnuExplore2, Me.mnuExploreBoth})
        Me.mnuExplore.Image = CType(resources.GetObject("mnuExplore.Image"), System.Drawing.Image)
        Me.mnuExplore.Name = "mnuExplore"
        Me.mnuExplore.Size = New System.Drawing.Size(179, 22)
        Me.mnuExplore.Text = "Explorer..."
        '
        'mnuExplore1
        '
        Me.mnuExplore1.Name = "mnuExplore1"
        Me.mnuExplore1.Size = New System.Drawing.Size(179, 22)
        Me.mnuExplore1.Text = "Dossier sur Source 1"
        AddHandler Me.mnuExplore1.Click, AddressOf Me.MnuExplore1Activate
        '
        'mnuExplore2
        '
        Me.mnuExplore2.Name = "mnuExplore2"
        Me.mnuExplore2.Size = New System.Drawing.Size(179, 22)
        Me.mnuExplore2.Text = "Dossier sur Source 2"
        AddHandler Me.mnuExplore2.Click, AddressOf Me.MnuExplore2Activate
        '
        'mnuExploreBoth
        '
        Me.mnuExploreBoth.Name = "mnuExploreBoth"
        Me.mnuExploreBoth.Size = New System.Drawing.Size(179, 22)
        Me.mnuExploreBoth.Text = "Les deux dossiers"
        AddHandler Me.mnuExploreBoth.Click, AddressOf Me.MnuExploreBothActivate
        '
        'cmnuLvw
        '
        Me.cmnuLvw.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuShow, Me.mnuLRules, Me.mnuImmediate})
        Me.cmnuLvw.Name = "cmnuLvw"
        Me.cmnuLvw.Size = New System.Drawing.Size(180, 70)
        '
        'mnuShow
        '
        Me.mnuShow.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRecentOn1, Me.mnuRecentOn2, Me.mnuNewOn1, Me.mnuNewOn2, Me.mnuEquals, Me.mnuSeparator4, Me.mnuCheckAll, Me.mnuCheckNone})
        Me.mnuShow.Name = "mnuShow"
        Me.mnuShow.Size = New System.Drawing.Size(179, 22)
        Me.mnuShow.Text = "Afficher..."
        '
        'mnuRecentOn1
        '
        Me.mnuRecentOn1.Checked = True
        Me.mnuRecentOn1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuRecentOn1.Name = "mnuRecentOn1"
        Me.mnuRecentOn1.Size = New System.Drawing.Size(165, 22)
        Me.mnuRecentOn1.Text = "Plus récents sur 1"
        AddHandler Me.mnuRecentOn1.Click, AddressOf Me.MnuHideShowInLvw
        '
        'mnuRecentOn2
        '
        Me.mnuRecentOn2.Checked = True
        Me.mnuRecentOn2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuRecentOn2.Name = "mnuRecentOn2"
        Me.mnuRecentOn2.Size = New System.Drawing.Size(165, 22)
        Me.mnuRecentOn2.Text = "Plus récents sur 2"
        AddHandler Me.mnuRecentOn2.Click, AddressOf Me.MnuHideShowInLvw
        '
        'mnuNewOn1
        '
        Me.mnuNewOn1.Checked = True
        Me.mnuNewOn1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuNewOn1.Name = "mnuNewOn1"
        Me.mnuNewOn1.Size = New System.Drawing.Size(165, 22)
        Me.mnuNewOn1.Text = "Nouveaux sur 1"
        AddHandler Me.mnuNewOn1.Click, AddressOf Me.MnuHideShowInLvw
        '
        'mnuNewOn2
        '
        Me.mnuNewOn2.Checked = True
        Me.mnuNewOn2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuNewOn2.Name = "mnuNewOn2"
        Me.mnuNewOn2.Size = New System.Drawing.Size(165, 22)
        Me.mnuNewOn2.Text = "Nouveaux sur 2"
        AddHandler Me.mnuNewOn2.Click, AddressOf Me.MnuHideShowInLvw
        '
        'mnuEquals
        '
        Me.mnuEquals.Checked = True
        Me.mnuEquals.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuEquals.Name = "mnuEquals"
        Me.mnuEquals.Size = New System.Drawing.Size(165, 22)
        Me.mnuEquals.Text = "Egaux"
        AddHandler Me.mnuEquals.Click, AddressOf Me.MnuHideShowInLvw
        '
        'mnuSeparator4
        '
        Me.mnuSeparator4.Name = "mnuSeparator4"
        Me.mnuSeparator4.Size = New System.Drawing.Size(162, 6)
        '
        'mnuCheckAll
        '
        Me.mnuCheckAll.Name = "mnuCheckAll"
        Me.mnuCheckAll.Size = New System.Drawing.Size(165, 22)
        Me.mnuCheckAll.Text = "Tout afficher"
        AddHandler Me.mnuCheckAll.Click, AddressOf Me.MnuCheckAllActivate
        '
        'mnuCheckNone
        '
        Me.mnuCheckNone.Name = "mnuCheckNone"
        Me.mnuCheckNone.Size = New System.Drawing.Size(165, 22)
        Me.mnuCheckNone.Text = "Tout masquer"
        AddHandler Me.mnuCheckNone.Click, AddressOf Me.MnuCheckNoneActivate
        '
        'mnuLRules
        '
        Me.mnuLRules.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuLDoNothing, Me.mnuLMostRecent, Me.mnuLLessRecent, Me.mnuLDelete})
        Me.mnuLRules.Image = CType(resources.GetObject("mnuLRules.Image"), System.Drawing.Image)
        Me.mnuLRules.Name = "mnuLRules"
        Me.mnuLRules.Size = New System.Drawing.Size(179, 22)
        Me.mnuLRules.Text = "Règles locales"
        '
        'mnuLDoNothing
        '
        Me.mnuLDoNothing.Name = "mnuLDoNothing"
        Me.mnuLDoNothing.Size = New System.Drawing.Size(211, 22)
        Me.mnuLDoNothing.Text = "Ne rien faire"
        AddHandler Me.mnuLDoNothing.Click, AddressOf Me.MnuLocalRule
        '
        'mnuLMostRecent
        '
        Me.mnuLMostRecent.Image = CType(resources.GetObject("mnuLMostRecent.Image"), System.Drawing.Image)
        Me.mnuLMostRecent.Name = "mnuLMostRecent"
        Me.mnuLMostRecent.Size = New System.Drawing.Size(211, 22)
        Me.mnuLMostRecent.Text = "Dupliquer les plus récents"
        AddHandler Me.mnuLMostRecent.Click, AddressOf Me.MnuLocalRule
        '
        'mnuLLessRecent
        '
        Me.mnuLLessRecent.Image = CType(resources.GetObject("mnuLLessRecent.Image"), System.Drawing.Image)
        Me.mnuLLessRecent.Name = "mnuLLessRecent"
        Me.mnuLLessRecent.Size = New System.Drawing.Size(211, 22)
        Me.mnuLLessRecent.Text = "Dupliquer les plus anciens"
        AddHandler Me.mnuLLessRecent.Click, AddressOf Me.MnuLocalRule
        '
        'mnuLDelete
        '
        Me.mnuLDelete.Image = CType(resources.GetObject("mnuLDelete.Image"), System.Drawing.Image)
        Me.mnuLDelete.Name = "mnuLDelete"
        Me.mnuLDelete.Size = New System.Drawing.Size(211, 22)
        Me.mnuLDelete.Text = "Supprimer les fichiers"
        AddHandler Me.mnuLDelete.Click, AddressOf Me.MnuLocalRule
        '
        'mnuImmediate
        '
        Me.mnuImmediate.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEqualTicks, Me.mnuForceNow, Me.mnuDeleteFiles})
        Me.mnuImmediate.Name = "mnuImmediate"
        Me.mnuImmediate.Size = New System.Drawing.Size(179, 22)
        Me.mnuImmediate.Text = "Actions immédiates"
        '
        'mnuEqualTicks
        '
        Me.mnuEqualTicks.Image = CType(resources.GetObject("mnuEqualTicks.Image"), System.Drawing.Image)
        Me.mnuEqualTicks.Name = "mnuEqualTicks"
        Me.mnuEqualTicks.Size = New System.Drawing.Size(254, 22)
        Me.mnuEqualTicks.Text = "Forcer dates égales"
        AddHandler Me.mnuEqualTicks.Click, AddressOf Me.MnuEqualTicksActivate
        '
        'mnuForceNow
        '
        Me.mnuForceNow.Name = "mnuForceNow"
        Me.mnuForceNow.Size = New System.Drawing.Size(254, 22)
        Me.mnuForceNow.Text = "Forcer date courante sur orphelins"
        AddHandler Me.mnuForceNow.Click, AddressOf Me.MnuForceNowActivate
        '
        'mnuDeleteFiles
        '
        Me.mnuDeleteFiles.Image = CType(resources.GetObject("mnuDeleteFiles.Image"), System.Drawing.Image)
        Me.mnuDeleteFiles.Name = "mnuDeleteFiles"
        Me.mnuDeleteFiles.Size = New System.Drawing.Size(254, 22)
        Me.mnuDeleteFiles.Text = "Supprimer les fichiers"
        AddHandler Me.mnuDeleteFiles.Click, AddressOf Me.MnuDeleteFilesActivate
        '
        'cmnuGrd
        '
        Me.cmnuGrd.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToRep, Me.mnuContextRun, Me.mnuSeparator5, Me.mnuCDel, Me.mnuCDelSel, Me.mnuCDelAll})
        Me.cmnuGrd.Name = "cmnuGrd"
        Me.cmnuGrd.Size = New System.Drawing.Size(285, 120)
        '
        'mnuToRep
        '
        Me.mnuToRep.Image = CType(resources.GetObject("mnuToRep.Image"), System.Drawing.Image)
        Me.mnuToRep.Name = "mnuToRep"
        Me.mnuToRep.Size = New System.Drawing.Size(284, 22)
        Me.mnuToRep.Text = "Se positionner dans le répertoire associé"
        AddHandler Me.mnuToRep.Click, AddressOf Me.MnuToRepActivate
        '
        'mnuContextRun
        '
        Me.mnuContextRun.Image = CType(resources.GetObject("mnuContextRun.Image"), System.Drawing.Image)
        Me.mnuContextRun.Name = "mnuContextRun"
        Me.mnuContextRun.Size = New System.Drawing.Size(284, 22)
        Me.mnuContextRun.Text = "Exécuter ce fichier"
        AddHandler Me.mnuContextRun.Click, AddressOf Me.MnuContextRunClick
        '
        'mnuSeparator5
        '
        Me.mnuSeparator5.Name = "mnuSeparator5"
        Me.mnuSeparator5.Size = New System.Drawing.Size(281, 6)
        '
        'mnuCDel
        '
        Me.mnuCDel.Image = CType(resources.GetObject("mnuCDel.Image"), System.Drawing.Image)
        Me.mnuCDel.Name = "mnuCDel"
        Me.mnuCDel.Size = New System.Drawing.Size(284, 22)
        Me.mnuCDel.Text = "Supprimer le fichier"
        AddHandler Me.mnuCDel.Click, AddressOf Me.MnuCDelActivate
        '
        'mnuCDelSel
        '
        Me.mnuCDelSel.Image = CType(resources.GetObject("mnuCDelSel.Image"), System.Drawing.Image)
        Me.mnuCDelSel.Name = "mnuCDelSel"
        Me.mnuCDelSel.Size = New System.Drawing.Size(284, 22)
        Me.mnuCDelSel.Text = "Supprimer la sélection"
        AddHandler Me.mnuCDelSel.Click, AddressOf Me.MnuCDelSelActivate
        '
        'mnuCDelAll
        '
        Me.mnuCDelAll.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCDelAll12, Me.mnuCDelAll21})
        Me.mnuCDelAll.Image = CType(resources.GetObject("mnuCDelAll.Image"), System.Drawing.Image)
        Me.mnuCDelAll.Name = "mnuCDelAll"
        Me.mnuCDelAll.Size = New System.Drawing.Size(284, 22)
        Me.mnuCDelAll.Text = "Supprimer les fichiers à copier..."
        '
        'mnuCDelAll12
        '
        Me.mnuCDelAll12.Name = "mnuCDelAll12"
        Me.mnuCDelAll12.Size = New System.Drawing.Size(129, 22)
        Me.mnuCDelAll12.Text = "de 1 vers 2"
        AddHandler Me.mnuCDelAll12.Click, AddressOf Me.MnuCDelAll12Activate
        '
        'mnuCDelAll21
        '
        Me.mnuCDelAll21.Name = "mnuCDelAll21"
        Me.mnuCDelAll21.Size = New System.Drawing.Size(129, 22)
        Me.mnuCDelAll21.Text = "de 2 vers 1"
        AddHandler Me.mnuCDelAll21.Click, AddressOf Me.MnuCDelAll21Activate
        '
        'cmnuGrd2
        '
        Me.cmnuGrd2.Name = "cmnuGrd2"
        Me.cmnuGrd2.Size = New System.Drawing.Size(61, 4)
        '
        'toolStrip
        '
        Me.toolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btCompare, Me.btCompareChain, Me.btCancel, Me.btSeparator, Me.btSynchroT, Me.btSynchroP, Me.btUpdate})
        Me.toolStrip.Location = New System.Drawing.Point(0, 24)
        Me.toolStrip.Name = "toolStrip"
        Me.toolStrip.Size = New System.Drawing.Size(931, 25)
        Me.toolStrip.TabIndex = 7
        Me.toolStrip.Text = "toolStrip"
        '
        'btCompare
        '
        Me.btCompare.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btCompare.Image = CType(resources.GetObject("btCompare.Image"), System.Drawing.Image)
        Me.btCompare.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btCompare.Name = "btCompare"
        Me.btCompare.Size = New System.Drawing.Size(23, 22)
        Me.btCompare.Text = "Comparer"
        AddHandler Me.btCompare.Click, AddressOf Me.MnuCompareClick
        '
        'btCompareChain
        '
        Me.btCompareChain.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btCompareChain.Image = CType(resources.GetObject("btCompareChain.Image"), System.Drawing.Image)
        Me.btCompareChain.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btCompareChain.Name = "btCompareChain"
        Me.btCompareChain.Size = New System.Drawing.Size(23, 22)
        Me.btCompareChain.Text = "Comparer et enchaîner"
        AddHandler Me.btCompareChain.Click, AddressOf Me.MnuCompareChainClick
        '
        'btCancel
        '
        Me.btCancel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btCancel.Enabled = False
        Me.btCancel.Image = CType(resources.GetObject("btCancel.Image"), System.Drawing.Image)
        Me.btCancel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(23, 22)
        Me.btCancel.Text = "Annuler"
        AddHandler Me.btCancel.Click, AddressOf Me.BtCancelClick
        '
        'btSeparator
        '
        Me.btSeparator.Name = "btSeparator"
        Me.btSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'btSynchroT
        '
        Me.btSynchroT.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btSynchroT.Enabled = False
        Me.btSynchroT.Image = CType(resources.GetObject("btSynchroT.Image"), System.Drawing.Image)
        Me.btSynchroT.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btSynchroT.Name = "btSynchroT"
        Me.btSynchroT.Size = New System.Drawing.Size(23, 22)
        Me.btSynchroT.Text = "Synchroniser"
        AddHandler Me.btSynchroT.Click, AddressOf Me.MnuSynchroTActivate
        '
        'btSynchroP
        '
        Me.btSynchroP.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btSynchroP.Enabled = False
        Me.btSynchroP.Image = CType(resources.GetObject("btSynchroP.Image"), System.Drawing.Image)
        Me.btSynchroP.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btSynchroP.Name = "btSynchroP"
        Me.btSynchroP.Size = New System.Drawing.Size(23, 22)
        Me.btSynchroP.Text = "Synchroniser partiellement"
        AddHandler Me.btSynchroP.Click, AddressOf Me.MnuSynchroPActivate
        '
        'btUpdate
        '
        Me.btUpdate.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btUpdate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btUpdate.Image = CType(resources.GetObject("btUpdate.Image"), System.Drawing.Image)
        Me.btUpdate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btUpdate.Name = "btUpdate"
        Me.btUpdate.Size = New System.Drawing.Size(23, 22)
        Me.btUpdate.Text = "Vérifier les mises à jour"
        AddHandler Me.btUpdate.Click, AddressOf Me.MnuUpdatesActivate
        '
        'splitContainer1
        '
        Me.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitContainer1.IsSplitterFixed = True
        Me.splitContainer1.Location = New System.Drawing.Point(0, 49)
        Me.splitContainer1.Name = "splitContainer1"
        Me.splitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitContainer1.Panel1
        '
        Me.splitContainer1.Panel1.Controls.Add(Me.cbarSources)
        '
        'splitContainer1.Panel2
        '
        Me.splitContainer1.Panel2.Controls.Add(Me.splitContainer2)
        Me.splitContainer1.Size = New System.Drawing.Size(931, 444)
        Me.splitContainer1.SplitterDistance = 92
        Me.splitContainer1.TabIndex = 8
        '
        'cbarSources
        '
        Me.cbarSources.AddRemoveButtonsVisible = False
        Me.cbarSources.Closable = False
        Me.cbarSources.Controls.Add(Me.pnlSources)
        Me.cbarSources.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbarSources.DrawActionsButton = False
        Me.cbarSources.Flow = TD.SandBar.ToolBarLayout.Horizontal
        Me.cbarSources.Guid = New System.Guid("2ada6707-7f1c-4e74-b4d0-4a312a035e2f")
        Me.cbarSources.Location = New System.Drawing.Point(0, 0)
        Me.cbarSources.Movable = False
        Me.cbarSources.Name = "cbarSources"
        Me.cbarSources.Size = New System.Drawing.Size(931, 92)
        Me.cbarSources.TabIndex = 0
        Me.cbarSources.Text = "Sources"
        '
        'pnlSources
        '
        Me.pnlSources.Controls.Add(Me.chkMem)
        Me.pnlSources.Controls.Add(Me.cboSource2)
        Me.pnlSources.Controls.Add(Me.cboSource1)
        Me.pnlSources.Controls.Add(Me.label2)
        Me.pnlSources.Controls.Add(Me.label1)
        Me.pnlSources.Location = New System.Drawing.Point(2, 27)
        Me.pnlSources.Name = "pnlSources"
        Me.pnlSources.Size = New System.Drawing.Size(927, 63)
        Me.pnlSources.TabIndex = 0
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.BackColor = System.Drawing.Color.Transparent
        Me.label2.Location = New System.Drawing.Point(12, 37)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(50, 13)
        Me.label2.TabIndex = 3
        Me.label2.Text = "Source 2"
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.BackColor = System.Drawing.Color.Transparent
        Me.label1.Location = New System.Drawing.Point(12, 10)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(50, 13)
        Me.label1.TabIndex = 2
        Me.label1.Text = "Source 1"
        '
        'splitContainer2
        '
        Me.splitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.splitContainer2.Name = "splitContainer2"
        '
        'splitContainer2.Panel1
        '
        Me.splitContainer2.Panel1.Controls.Add(Me.cbarTvw)
        '
        'splitContainer2.Panel2
        '
        Me.splitContainer2.Panel2.Controls.Add(Me.splitContainer3)
        Me.splitContainer2.Size = New System.Drawing.Size(931, 348)
        Me.splitContainer2.SplitterDistance = 286
        Me.splitContainer2.TabIndex = 0
        '
        'cbarTvw
        '
        Me.cbarTvw.AddRemoveButtonsVisible = False
        Me.cbarTvw.Closable = False
        Me.cbarTvw.Controls.Add(Me.pnlTvw)
        Me.cbarTvw.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbarTvw.DrawActionsButton = False
        Me.cbarTvw.Flow = TD.SandBar.ToolBarLayout.Horizontal
        Me.cbarTvw.Guid = New System.Guid("b277f257-8064-4375-bacb-7e93f29ec2bc")
        Me.cbarTvw.Location = New System.Drawing.Point(0, 0)
        Me.cbarTvw.Movable = False
        Me.cbarTvw.Name = "cbarTvw"
        Me.cbarTvw.Size = New System.Drawing.Size(286, 348)
        Me.cbarTvw.TabIndex = 0
        Me.cbarTvw.Text = "Dossiers"
        '
        'pnlTvw
        '
        Me.pnlTvw.Controls.Add(Me.tvwDirectory)
        Me.pnlTvw.Location = New System.Drawing.Point(2, 27)
        Me.pnlTvw.Name = "pnlTvw"
        Me.pnlTvw.Size = New System.Drawing.Size(282, 319)
        Me.pnlTvw.TabIndex = 0
        '
        'splitContainer3
        '
        Me.splitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.splitContainer3.Name = "splitContainer3"
        Me.splitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitContainer3.Panel1
        '
        Me.splitContainer3.Panel1.Controls.Add(Me.cbarLvw)
        '
        'splitContainer3.Panel2
        '
        Me.splitContainer3.Panel2.Controls.Add(Me.cbarActions)
        Me.splitContainer3.Size = New System.Drawing.Size(641, 348)
        Me.splitContainer3.SplitterDistance = 156
        Me.splitContainer3.TabIndex = 0
        '
        'cbarLvw
        '
        Me.cbarLvw.AddRemoveButtonsVisible = False
        Me.cbarLvw.Closable = False
        Me.cbarLvw.Controls.Add(Me.pnlLvw)
        Me.cbarLvw.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbarLvw.DrawActionsButton = False
        Me.cbarLvw.Flow = TD.SandBar.ToolBarLayout.Horizontal
        Me.cbarLvw.Guid = New System.Guid("011591ee-b46e-4d92-ae68-bb1ad92b01db")
        Me.cbarLvw.Location = New System.Drawing.Point(0, 0)
        Me.cbarLvw.Movable = False
        Me.cbarLvw.Name = "cbarLvw"
        Me.cbarLvw.Size = New System.Drawing.Size(641, 156)
        Me.cbarLvw.TabIndex = 0
        Me.cbarLvw.Text = "Fichiers"
        '
        'pnlLvw
        '
        Me.pnlLvw.Controls.Add(Me.lvwFiles)
        Me.pnlLvw.Location = New System.Drawing.Point(2, 27)
        Me.pnlLvw.Name = "pnlLvw"
        Me.pnlLvw.Size = New System.Drawing.Size(637, 127)
        Me.pnlLvw.TabIndex = 0
        '
        'lvwFiles
        '
        Me.lvwFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.headNom, Me.headDate1, Me.headSize1, Me.headDate2, Me.headSize2})
        Me.lvwFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwFiles.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvwFiles.Location = New System.Drawing.Point(0, 0)
        Me.lvwFiles.MultiSelect = False
        Me.lvwFiles.Name = "lvwFiles"
        Me.lvwFiles.Size = New System.Drawing.Size(637, 127)
        Me.lvwFiles.SmallImageList = Me.imgIcones
        Me.lvwFiles.TabIndex = 0
        Me.lvwFiles.UseCompatibleStateImageBehavior = False
        Me.lvwFiles.View = System.Windows.Forms.View.Details
        AddHandler Me.lvwFiles.SelectedIndexChanged, AddressOf Me.LvwFilesSelectedIndexChanged
        AddHandler Me.lvwFiles.MouseDown, AddressOf Me.LvwFilesMouseDown
        '
        'headNom
        '
        Me.headNom.Text = "Nom"
        Me.headNom.Width = 215
        '
        'headDate1
        '
        Me.headDate1.Text = "Date sur 1"
        Me.headDate1.Width = 120
        '
        'headSize1
        '
        Me.headSize1.Text = "Taille sur 1"
        Me.headSize1.Width = 70
        '
        'headDate2
        '
        Me.headDate2.Text = "Date sur 2"
        Me.headDate2.Width = 115
        '
        'headSize2
        '
        Me.headSize2.Text = "Taille sur 2"
        Me.headSize2.Width = 70
        '
        'cbarActions
        '
        Me.cbarActions.AddRemoveButtonsVisible = False
        Me.cbarActions.Closable = False
        Me.cbarActions.Controls.Add(Me.pnlActions)
        Me.cbarActions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbarActions.DrawActionsButton = False
        Me.cbarActions.Flow = TD.SandBar.ToolBarLayout.Horizontal
        Me.cbarActions.Guid = New System.Guid("9e845b5a-1cd7-4b2f-8f78-b21a912ad9f3")
        Me.cbarActions.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.btRule, Me.btReport, Me.btLog})
        Me.cbarActions.Location = New System.Drawing.Point(0, 0)
        Me.cbarActions.Movable = False
        Me.cbarActions.Name = "cbarActions"
        Me.cbarActions.Size = New System.Drawing.Size(641, 188)
        Me.cbarActions.TabIndex = 0
        Me.cbarActions.Text = "Actions"
        '
        'pnlActions
        '
        Me.pnlActions.Controls.Add(Me.grpRule)
        Me.pnlActions.Controls.Add(Me.grpLog)
        Me.pnlActions.Controls.Add(Me.grpReport)
        Me.pnlActions.Location = New System.Drawing.Point(2, 49)
        Me.pnlActions.Name = "pnlActions"
        Me.pnlActions.Size = New System.Drawing.Size(637, 137)
        Me.pnlActions.TabIndex = 0
        '
        'grpRule
        '
        Me.grpRule.BackColor = System.Drawing.Color.Transparent
        Me.grpRule.Controls.Add(Me.chkRulePermanent)
        Me.grpRule.Controls.Add(Me.optDelete)
        Me.grpRule.Controls.Add(Me.optLessRecent)
        Me.grpRule.Controls.Add(Me.optMostRecent)
        Me.grpRule.Controls.Add(Me.optDoNothing)
        Me.grpRule.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpRule.Location = New System.Drawing.Point(0, 0)
        Me.grpRule.Name = "grpRule"
        Me.grpRule.Size = New System.Drawing.Size(637, 137)
        Me.grpRule.TabIndex = 0
        Me.grpRule.TabStop = False
        Me.grpRule.Visible = False
        '
        'chkRulePermanent
        '
        Me.chkRulePermanent.AutoSize = True
        Me.chkRulePermanent.Location = New System.Drawing.Point(26, 87)
        Me.chkRulePermanent.Name = "chkRulePermanent"
        Me.chkRulePermanent.Size = New System.Drawing.Size(228, 17)
        Me.chkRulePermanent.TabIndex = 4
        Me.chkRulePermanent.Text = "Toujours utiliser cette action pour ce fichier"
        Me.chkRulePermanent.UseVisualStyleBackColor = True
        AddHandler Me.chkRulePermanent.CheckedChanged, AddressOf Me.ChkRulePermanentCheckedChanged
        '
        'optDelete
        '
        Me.optDelete.AutoSize = True
        Me.optDelete.Location = New System.Drawing.Point(251, 49)
        Me.optDelete.Name = "optDelete"
        Me.optDelete.Size = New System.Drawing.Size(114, 17)
        Me.optDelete.TabIndex = 3
        Me.optDelete.Text = "Supprimer le fichier"
        Me.optDelete.UseVisualStyleBackColor = True
        AddHandler Me.optDelete.Click, AddressOf Me.OptDeleteCheckedChanged
        '
        'optLessRecent
        '
        Me.optLessRecent.AutoSize = True
        Me.optLessRecent.Location = New System.Drawing.Point(26, 49)
        Me.optLessRecent.Name = "optLessRecent"
        Me.optLessRecent.Size = New System.Drawing.Size(138, 17)
        Me.optLessRecent.TabIndex = 2
        Me.optLessRecent.Text = "Dupliquer le plus ancien"
        Me.optLessRecent.UseVisualStyleBackColor = True
        AddHandler Me.optLessRecent.Click, AddressOf Me.OptLessRecentCheckedChanged
        '
        'optMostRecent
        '
        Me.optMostRecent.AutoSize = True
        Me.optMostRecent.Location = New System.Drawing.Point(26, 26)
        Me.optMostRecent.Name = "optMostRecent"
        Me.optMostRecent.Size = New System.Drawing.Size(136, 17)
        Me.optMostRecent.TabIndex = 1
        Me.optMostRecent.Text = "Dupliquer le plus récent"
        Me.optMostRecent.UseVisualStyleBackColor = True
        AddHandler Me.optMostRecent.Click, AddressOf Me.OptMostRecentCheckedChanged
        '
        'optDoNothing
        '
        Me.optDoNothing.AutoSize = True
        Me.optDoNothing.Checked = True
        Me.optDoNothing.Location = New System.Drawing.Point(251, 26)
        Me.optDoNothing.Name = "optDoNothing"
        Me.optDoNothing.Size = New System.Drawing.Size(82, 17)
        Me.optDoNothing.TabIndex = 0
        Me.optDoNothing.TabStop = True
        Me.optDoNothing.Text = "Ne rien faire"
        Me.optDoNothing.UseVisualStyleBackColor = True
        AddHandler Me.optDoNothing.Click, AddressOf Me.OptDoNothingCheckedChanged
        '
        'grpLog
        '
        Me.grpLog.BackColor = System.Drawing.Color.Transparent
        Me.grpLog.Controls.Add(Me.txtLog)
        Me.grpLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpLog.Location = New System.Drawing.Point(0, 0)
        Me.grpLog.Name = "grpLog"
        Me.grpLog.Size = New System.Drawing.Size(637, 137)
        Me.grpLog.TabIndex = 6
        Me.grpLog.TabStop = False
        Me.grpLog.Visible = False
        '
        'txtLog
        '
        Me.txtLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtLog.Location = New System.Drawing.Point(3, 16)
        Me.txtLog.Multiline = True
        Me.txtLog.Name = "txtLog"
        Me.txtLog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtLog.Size = New System.Drawing.Size(631, 118)
        Me.txtLog.TabIndex = 0
        '
        'grpReport
        '
        Me.grpReport.BackColor = System.Drawing.Color.Transparent
        Me.grpReport.Controls.Add(Me.grdReport)
        Me.grpReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpReport.Location = New System.Drawing.Point(0, 0)
        Me.grpReport.Name = "grpReport"
        Me.grpReport.Size = New System.Drawing.Size(637, 137)
        Me.grpReport.TabIndex = 5
        Me.grpReport.TabStop = False
        Me.grpReport.Visible = False
        '
        'grdReport
        '
        Me.grdReport.AutoSizeMinHeight = 10
        Me.grdReport.AutoSizeMinWidth = 10
        Me.grdReport.AutoStretchColumnsToFitWidth = False
        Me.grdReport.AutoStretchRowsToFitHeight = False
        Me.grdReport.ContextMenuStyle = SourceGrid2.ContextMenuStyle.None
        Me.grdReport.CustomSort = False
        Me.grdReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdReport.GridToolTipActive = True
        Me.grdReport.Location = New System.Drawing.Point(3, 16)
        Me.grdReport.Name = "grdReport"
        Me.grdReport.Size = New System.Drawing.Size(631, 118)
        Me.grdReport.SpecialKeys = SourceGrid2.GridSpecialKeys.Default
        Me.grdReport.TabIndex = 0
        '
        'btRule
        '
        Me.btRule.Icon = CType(resources.GetObject("btRule.Icon"), System.Drawing.Icon)
        Me.btRule.Text = "Règle du fichier"
        AddHandler Me.btRule.Activate, AddressOf Me.BtRuleActivate
        '
        'btReport
        '
        Me.btReport.Icon = CType(resources.GetObject("btReport.Icon"), System.Drawing.Icon)
        Me.btReport.Text = "Récapitulatif"
        AddHandler Me.btReport.Activate, AddressOf Me.BtReportActivate
        '
        'btLog
        '
        Me.btLog.Icon = CType(resources.GetObject("btLog.Icon"), System.Drawing.Icon)
        Me.btLog.Text = "Journal"
        AddHandler Me.btLog.Activate, AddressOf Me.BtLogActivate
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(931, 512)
        Me.Controls.Add(Me.splitContainer1)
        Me.Controls.Add(Me.toolStrip)
        Me.Controls.Add(Me.prgAvance)
        Me.Controls.Add(Me.status)
        Me.Controls.Add(Me.mnu)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.mnu
        Me.Name = "MainForm"
        Me.Text = "SyncMX"
        AddHandler Me.Load, AddressOf Me.MainFormLoad
        AddHandler Me.FormClosed, AddressOf Me.MainFormFormClosed
        AddHandler Me.Resize, AddressOf Me.MainFormResize
        Me.mnu.ResumeLayout(False)
        Me.mnu.PerformLayout()
        Me.cmnuTvw.ResumeLayout(False)
        Me.cmnuLvw.ResumeLayout(False)
        Me.cmnuGrd.ResumeLayout(False)
        Me.toolStrip.ResumeLayout(False)
        Me.toolStrip.PerformLayout()
        Me.splitContainer1.Panel1.ResumeLayout(False)
        Me.splitContainer1.Panel2.ResumeLayout(False)
        Me.splitContainer1.ResumeLayout(False)
        Me.cbarSources.ResumeLayout(False)
        Me.pnlSources.ResumeLayout(False)
        Me.pnlSources.PerformLayout()
        Me.splitContainer2.Panel1.ResumeLayout(False)
        Me.splitContainer2.Panel2.ResumeLayout(False)
        Me.splitContainer2.ResumeLayout(False)
        Me.cbarTvw.ResumeLayout(False)
        Me.pnlTvw.ResumeLayout(False)
        Me.splitContainer3.Panel1.ResumeLayout(False)
        Me.splitContainer3.Panel2.ResumeLayout(False)
        Me.splitContainer3.ResumeLayout(False)
        Me.cbarLvw.ResumeLayout(False)
        Me.pnlLvw.ResumeLayout(False)
        Me.cbarActions.ResumeLayout(False)
        Me.pnlActions.ResumeLayout(False)
        Me.grpRule.ResumeLayout(False)
        Me.grpRule.PerformLayout()
        Me.grpLog.ResumeLayout(False)
        Me.grpLog.PerformLayout()
        Me.grpReport.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private mnuSauvDiffAll As System.Windows.Forms.ToolStripMenuItem
    Private mnuSauvDiffCur As System.Windows.Forms.ToolStripMenuItem
    Private mnuSauvDiff As System.Windows.Forms.ToolStripMenuItem
    Private btCompareChain As System.Windows.Forms.ToolStripButton
    Private mnuCompareChain As System.Windows.Forms.ToolStripMenuItem
    Private mnuDeletePermanent As System.Windows.Forms.ToolStripMenuItem
    Private mnuLessRecentPermanent As System.Windows.Forms.ToolStripMenuItem
    Private mnuMostRecentPermanent As System.Windows.Forms.ToolStripMenuItem
    Private mnuDoNothingPermanent As System.Windows.Forms.ToolStripMenuItem
    Private mnuRulePermanent As System.Windows.Forms.ToolStripMenuItem
    Private mnuEqualTicksR As System.Windows.Forms.ToolStripMenuItem
    Private mnuContextRun As System.Windows.Forms.ToolStripMenuItem
    Private btCancel As System.Windows.Forms.ToolStripButton
    Private headSize2 As System.Windows.Forms.ColumnHeader
    Private headSize1 As System.Windows.Forms.ColumnHeader
    Private btSeparator As System.Windows.Forms.ToolStripSeparator
    Private toolStrip As System.Windows.Forms.ToolStrip
    Private btUpdate As System.Windows.Forms.ToolStripButton
    Private btSynchroP As System.Windows.Forms.ToolStripButton
    Private btSynchroT As System.Windows.Forms.ToolStripButton
    Private btCompare As System.Windows.Forms.ToolStripButton
    Private mnuSeparator1 As System.Windows.Forms.ToolStripSeparator
    Private mnuSeparator2 As System.Windows.Forms.ToolStripSeparator
    Private mnuSeparator3 As System.Windows.Forms.ToolStripSeparator
    Private mnuSeparator4 As System.Windows.Forms.ToolStripSeparator
    Private mnuSeparator5 As System.Windows.Forms.ToolStripSeparator
    Private mnuEqualTicks As System.Windows.Forms.ToolStripMenuItem
    Private mnuShow As System.Windows.Forms.ToolStripMenuItem
    Private chkRulePermanent As System.Windows.Forms.CheckBox
    Private mnuCDelSel As System.Windows.Forms.ToolStripMenuItem
    Private imgDivers As System.Windows.Forms.ImageList
    Private mnuCDelAll21 As System.Windows.Forms.ToolStripMenuItem
    Private mnuCDelAll12 As System.Windows.Forms.ToolStripMenuItem
    Private mnuCDelAll As System.Windows.Forms.ToolStripMenuItem
    Private cmnuGrd2 As System.Windows.Forms.ContextMenuStrip
    Private mnuDoublons2 As System.Windows.Forms.ToolStripMenuItem
    Private mnuDoublons1 As System.Windows.Forms.ToolStripMenuItem
    Private mnuDoublons As System.Windows.Forms.ToolStripMenuItem
    Private mnuUpdates As System.Windows.Forms.ToolStripMenuItem
    Private helpProvider As System.Windows.Forms.HelpProvider
    Private mnuForceNow As System.Windows.Forms.ToolStripMenuItem
    Private mnuCDel As System.Windows.Forms.ToolStripMenuItem
    Private mnuToRep As System.Windows.Forms.ToolStripMenuItem
    Private cmnuGrd As System.Windows.Forms.ContextMenuStrip
    Private chkMem As System.Windows.Forms.CheckBox
    Public prgAvance As System.Windows.Forms.ProgressBar
    Private txtLog As System.Windows.Forms.TextBox
    Private grpLog As System.Windows.Forms.GroupBox
    Private btLog As TD.SandBar.ButtonItem
    Private mnuDeleteLog As System.Windows.Forms.ToolStripMenuItem
    Private mnuSynchroP As System.Windows.Forms.ToolStripMenuItem
    Private mnuSynchroT As System.Windows.Forms.ToolStripMenuItem
    Private mnuExploreBoth As System.Windows.Forms.ToolStripMenuItem
    Private mnuExplore2 As System.Windows.Forms.ToolStripMenuItem
    Private mnuExplore1 As System.Windows.Forms.ToolStripMenuItem
    Private mnuExplore As System.Windows.Forms.ToolStripMenuItem
    Private mnuDeleteRecents As System.Windows.Forms.ToolStripMenuItem
    Private mnuDeleteDir As System.Windows.Forms.ToolStripMenuItem
    Private mnuImmediate2 As System.Windows.Forms.ToolStripMenuItem
    Private mnuEquals As System.Windows.Forms.ToolStripMenuItem
    Private mnuImmediate As System.Windows.Forms.ToolStripMenuItem
    Private mnuDeleteFiles As System.Windows.Forms.ToolStripMenuItem
    Private mnuLRules As System.Windows.Forms.ToolStripMenuItem
    Private mnuLDoNothing As System.Windows.Forms.ToolStripMenuItem
    Private mnuLMostRecent As System.Windows.Forms.ToolStripMenuItem
    Private mnuLLessRecent As System.Windows.Forms.ToolStripMenuItem
    Private mnuLDelete As System.Windows.Forms.ToolStripMenuItem
    Private mnuCheckNone As System.Windows.Forms.ToolStripMenuItem
    Private mnuCheckAll As System.Windows.Forms.ToolStripMenuItem
    Private mnuNewOn2 As System.Windows.Forms.ToolStripMenuItem
    Private mnuNewOn1 As System.Windows.Forms.ToolStripMenuItem
    Private mnuRecentOn2 As System.Windows.Forms.ToolStripMenuItem
    Private mnuRecentOn1 As System.Windows.Forms.ToolStripMenuItem
    Private cmnuLvw As System.Windows.Forms.ContextMenuStrip
    Private grdReport As SourceGrid2.Grid
    Private grpReport As System.Windows.Forms.GroupBox
    Private grpRule As System.Windows.Forms.GroupBox
    Private btRule As TD.SandBar.ButtonItem
    Private btReport As TD.SandBar.ButtonItem
    Private mnuSynchro As System.Windows.Forms.ToolStripMenuItem
    Private mnuCompare As System.Windows.Forms.ToolStripMenuItem
    Private cmnuTvw As System.Windows.Forms.ContextMenuStrip
    Private mnuDelete As System.Windows.Forms.ToolStripMenuItem
    Private mnuLessRecent As System.Windows.Forms.ToolStripMenuItem
    Private mnuMostRecent As System.Windows.Forms.ToolStripMenuItem
    Private mnuDoNothing As System.Windows.Forms.ToolStripMenuItem
    Private mnuRules As System.Windows.Forms.ToolStripMenuItem
    Private optDelete As System.Windows.Forms.RadioButton
    Private optLessRecent As System.Windows.Forms.RadioButton
    Private optDoNothing As System.Windows.Forms.RadioButton
    Private optMostRecent As System.Windows.Forms.RadioButton
    Private imgRep As System.Windows.Forms.ImageList
    Private imgIcones As System.Windows.Forms.ImageList
    Private headDate2 As System.Windows.Forms.ColumnHeader
    Private headDate1 As System.Windows.Forms.ColumnHeader
    Private headNom As System.Windows.Forms.ColumnHeader
    Private mnuAbout As System.Windows.Forms.ToolStripMenuItem
    Private mnuTopics As System.Windows.Forms.ToolStripMenuItem
    Private mnuOptions As System.Windows.Forms.ToolStripMenuItem
    Private mnuExit As System.Windows.Forms.ToolStripMenuItem
    Private mnu As System.Windows.Forms.MenuStrip
    Private mnuFile As System.Windows.Forms.ToolStripMenuItem
    Private mnuTools As System.Windows.Forms.ToolStripMenuItem
    Private mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Private pnlLvw As TD.SandBar.ContainerBarClientPanel
    Private pnlActions As TD.SandBar.ContainerBarClientPanel
    Private pnlSources As TD.SandBar.ContainerBarClientPanel
    Private pnlTvw As TD.SandBar.ContainerBarClientPanel
    Private istatus As TD.SandBar.StatusBarItem
    Public cboSource1 As TD.SandBar.FlatComboBox
    Public cboSource2 As TD.SandBar.FlatComboBox
    Private lvwFiles As System.Windows.Forms.ListView
    Private label1 As System.Windows.Forms.Label
    Private label2 As System.Windows.Forms.Label
    Private dlgBrowse As System.Windows.Forms.FolderBrowserDialog
    Private status As TD.SandBar.StatusBar
    Private cbarLvw As TD.SandBar.ContainerBar
    Private cbarActions As TD.SandBar.ContainerBar
    Private tvwDirectory As System.Windows.Forms.TreeView
    Private cbarTvw As TD.SandBar.ContainerBar
    Private cbarSources As TD.SandBar.ContainerBar
    Private splitContainer3 As System.Windows.Forms.SplitContainer
    Private splitContainer2 As System.Windows.Forms.SplitContainer
    Private splitContainer1 As System.Windows.Forms.SplitContainer

End Class
