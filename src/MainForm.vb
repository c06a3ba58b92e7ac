' Compares two folder trees and lets the user synchronise them. Both trees are read into lists of
' clsFile entries, and entries are paired by relative path and marked equal, newer or older by
' date or by size. The result is shown as a folder tree, a file list and a grid report. Each entry
' carries a rule, and BuildArrays turns the rules into copy and delete lists that LaunchSynchro
' executes before comparing again. The same lists also serve a duplicate search inside one source,
' and a differential backup that compares source 1 with its XML snapshot from an earlier compare
' and zips the files its rules send out. State is shared through VmListe1, VmListe2, the Tag
' properties of the tree, combos, grid and menus, and the global cancel flag, and Fige locks the
' controls around long tasks.
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.Serialization
Imports SharpCompress
Imports SharpCompress.Writers
Imports TD.SandBar


Partial Public Class MainForm
    ''' <summary>
    ''' Shared handle to the form instance, assigned before anything else in the constructor so
    ''' other modules can reach the form's members.
    ''' </summary>
    Public Shared VgMe As MainForm

    Public Sub New()
        VgMe = Me

        ' The integrity check runs before InitializeComponent; when it fails the process is killed
        ' at once, so no control, tray icon or timer is built.
        If CheckIntegrity() = False Then
            Process.GetCurrentProcess.Kill()
            Return
        End If

        ' The Me.InitializeComponent call is required for Windows Forms designer support.
        Me.InitializeComponent()

        ' False lets ChkRulePermanentCheckedChanged record changes; LvwFilesSelectedIndexChanged
        ' sets it True only while it mirrors a file's stored flag into the box.
        chkRulePermanent.Tag = False
        ' Les menus de règles portent leur règle dans Tag (MnuGlobalRule, MnuLocalRule).
        mnuDoNothing.Tag = clsFile.EgRule.DoNothing : mnuLDoNothing.Tag = clsFile.EgRule.DoNothing
        ' Both rule menus map "most recent" to Copy and "less recent" to KeepLessRecent;
        ' BuildArrays then picks the copy direction from each file's state, so a new rule item
        ' only needs its Tag set here.
        mnuMostRecent.Tag = clsFile.EgRule.Copy : mnuLMostRecent.Tag = clsFile.EgRule.Copy
        mnuLessRecent.Tag = clsFile.EgRule.KeepLessRecent : mnuLLessRecent.Tag = clsFile.EgRule.KeepLessRecent
        mnuDelete.Tag = clsFile.EgRule.Delete : mnuLDelete.Tag = clsFile.EgRule.Delete
        SetTip(chkMem, "Sauvegarder les sources dans les listes")

        'define taskbar popup menu
        VgTray = New NotifyIcon(Me.components)
        ' The tray icon reuses the form icon and shows the application name as its tooltip.
        VgTray.Icon = Me.Icon
        VgTray.Text = "SyncMX"

        'Initialise un timer de 10 sec...
        VgTimer = New Timer
        ' 10 000 ms gives a ten-second period; MainFormLoad starts the timer only when the
        ' CheckForUpdate setting is on.
        VgTimer.Interval = 10000
    End Sub

#Region "Miscellaneous functions related to the form"
    ''' <summary>
    ''' Entries read from source 1, or from source 1 during a duplicate search; each carries its
    ''' state, its rule, its folder node and, once paired, its counterpart in RefFile.
    ''' </summary>
    Private VmListe1 As New ArrayList
    ''' <summary>
    ''' Entries read from source 2, from source 2 during a duplicate search, or the list
    ''' deserialised from a snapshot in differential mode, in which case GoCompare replaces the
    ''' object itself.
    ''' </summary>
    Private VmListe2 As New ArrayList
    ''' <summary>
    ''' Total size text written by ReportHeader, which ShowReport and ShowDoublons call only with
    ''' ShowSize on, and quoted in LaunchSynchro's log line.
    ''' </summary>
    Private VmVolume As String
    ''' <summary>
    ''' Created at the end of MainFormLoad; Fige, GoCompare and the other progress code set
    ''' ShowInTaskbar on it, so none of them may run before the form has loaded.
    ''' </summary>
    Public VgBar As Win7Taskbar.Windows7ProgressBar

    'Interaction system
    Private WithEvents VmInteraction As New clsInteraction
    ''' <summary>
    ''' A path received from another instance becomes source 2 after Matching8Name; synchronisation
    ''' is switched off because the pair shown is no longer the compared pair, and the next
    ''' successful compare turns it back on through Fige.
    ''' </summary>
    Public Sub InteractionOccured(ByVal VpPath As String) Handles VmInteraction.eMsgReceived
        cboSource2.Text = Matching8Name(VpPath)
        cboSource2.Focus()

        'desactivate sync because second is unwritable...
        mnuSynchro.Enabled = False
        btSynchroT.Enabled = False
        btSynchroP.Enabled = False
    End Sub

    'receive interaction command
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' The CgInteraction message carries interaction data in LParam. All other messages must still reach the
        ' base handler.
        If m.Msg = CgInteraction Then
            VmInteraction.BuildMessage(m.LParam)
        Else
            MyBase.WndProc(m)
        End If
    End Sub

    'Return the busy state
    Public Function IsBusy() As Boolean
        ' Fige disables the compare menu for the length of a long task and re-enables it
        ' afterwards, so a disabled menu is read as busy.
        Return Not mnuCompare.Enabled
    End Function

    'Is each visible file is associated to a doublon...
    Public Function IsDoublonMode() As Boolean
        ' tvwDirectory.Tag is 0 after GoCompare and 1 or 2 after a duplicate search in source 1 or
        ' 2, so any non-zero value means the tree and list show duplicates.
        If Me.tvwDirectory.Tag <> 0 Then Return True
        Return False
    End Function

    'Browse a source
    Private Sub SelectSource(ByVal VpCbo As FlatComboBox)
        ' The combo takes whatever SelectedPath holds once the dialog closes; the dialog result
        ' itself is not consulted.
        dlgBrowse.ShowDialog()
        VpCbo.Text = dlgBrowse.SelectedPath

        'Add, If does not exists, and change SelectedIndex if necessary
        If (VpCbo.Text.Trim <> "") And VpCbo.Items.IndexOf(VpCbo.Text) < 0 Then
            VpCbo.Items.Add(VpCbo.Text)
            VpCbo.SelectedIndex = VpCbo.Items.Count - 1

            'Keep record ?
            If Directory.Exists(VpCbo.Text) = True And chkMem.Checked = True Then
                SaveRecents(VpCbo)
                LOGWrite("Nouveau répertoire favori (" & VpCbo.Text & ").")

                'write the log
                txtLog.Text = LOGRead()
            End If
        End If
    End Sub

    ''' <summary>
    ''' With no argument it restores the idle text "Prêt"; long tasks call it between their phases.
    ''' </summary>
    Public Sub StatusText(Optional ByVal VpStr As String = "Prêt")
        'Set the text...
        istatus.Text = VpStr
        ' DoEvents repaints the status bar and lets queued input run while long work holds the UI
        ' thread, including a Cancel click that sets VgCancel, which GoCompare polls.
        Application.DoEvents()
    End Sub

    Public Function StatusTextGet() As String
        Return istatus.Text
    End Function

    ''' <summary>
    ''' Deletes the file at VpPath if it exists and drops the first entry of VpListe whose relative
    ''' path equals VpRelative. The result is True only when that entry's folder node is the
    ''' selected tree node, telling the caller the file list needs reloading; a missing file or no
    ''' matching entry gives False.
    ''' </summary>
    Private Function FileDelete(ByVal VpPath As String, ByVal VpRelative As String, ByRef VpListe As ArrayList) As Boolean
        'Delete this file anyway
        If File.Exists(VpPath) Then
            clsFile.SecureDelete(VpPath)

            'Delete from object list
            For Each MyFile As clsFile In VpListe
                If MyFile.Path = VpRelative Then
                    Dim VlGood As Boolean = MyFile.RefNode Is tvwDirectory.SelectedNode
                    ' Returning right after Remove ends the For Each before it can step over the
                    ' changed list.
                    VpListe.Remove(MyFile)
                    Return VlGood
                End If
            Next
        End If

        Return False
    End Function

    ''' <summary>
    ''' Deletes every entry of VpListe under one root and removes it from both shared lists, since
    ''' the report arrays mix entries from each side.
    ''' </summary>
    Private Sub FileDeleteAll(ByVal VpListe As ArrayList, ByVal Vp12 As Boolean)
        For Each VlFile As clsFile In VpListe
            ' Vp12 True joins the relative path to source 1, False to source 2; a list-2 entry in
            ' the 1-to-2 list therefore deletes the source-1 file with the same relative path.
            clsFile.SecureDelete(IIf(Vp12, cboSource1.Text, cboSource2.Text) + VlFile.Path)
            VmListe1.Remove(VlFile)
            VmListe2.Remove(VlFile)
        Next
    End Sub

    ''' <summary>
    ''' Deletes from disk every file the current rules would copy in one direction, then rebuilds
    ''' the report, tree selection and list; Fige brackets the work and leaves synchronisation
    ''' enabled afterwards.
    ''' </summary>
    Private Sub ManageDeleteAll(ByVal Vp12 As Boolean)
        Dim VlListe1, VlListe2 As New ArrayList
        Dim VlFiles12, VlFiles21 As New ArrayList

        Fige(True, True)
        StatusText("Construction des actions...")
        ' With VpForReport True the arrays hold clsFile objects, which FileDeleteAll needs for
        ' Path; the second call swaps the two copy lists so list-2 entries are filed by their own
        ' side, as ShowReport does.
        BuildArrays(VlFiles12, VlFiles21, VlListe1, VmListe1, True)
        BuildArrays(VlFiles21, VlFiles12, VlListe2, VmListe2, True)
        FileDeleteAll(IIf(Vp12, VlFiles12, VlFiles21), Vp12)
        ShowReport()

        ' The selected node may have lost its files, so selection returns to the root before the
        ' list is rebuilt.
        tvwDirectory.SelectedNode = tvwDirectory.Nodes(0)
        LoadLvw()
        Fige(False, True)
        tvwDirectory.Focus()
    End Sub

    ''' <summary>
    ''' Looks only at direct children and matches the text exactly, case included; returns Nothing
    ''' when no child has that name.
    ''' </summary>
    Private Function SearchNode(ByVal VpNode As TreeNode, ByVal VpText As String) As TreeNode
        For Each MyNode As TreeNode In VpNode.Nodes
            If MyNode.Text = VpText Then Return MyNode
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Marks a folder node with image VpDoublonMode (1 for a difference, 2 for a duplicate). If the
    ''' parent already carries the same mark the parent is collapsed, otherwise the node is made
    ''' visible, which expands every ancestor.
    ''' </summary>
    Private Sub GestVisibles(ByVal VpNode As TreeNode, Optional ByVal VpDoublonMode As Int32 = 1)
        'Keep visible...
        VpNode.ImageIndex = VpDoublonMode
        VpNode.SelectedImageIndex = VpDoublonMode

        If Not VpNode.Parent Is Nothing Then
            'Parent have images but current node does not
            If VpNode.Parent.ImageIndex = VpDoublonMode Then
                VpNode.Parent.Collapse()
            Else
                VpNode.EnsureVisible()
            End If
        End If
    End Sub

    'Add item & build tree
    Private Sub AddToTvw(ByRef VpFile As clsFile, Optional ByVal VpDoublonMode As Boolean = False)
        ' Places a file under its folder node, creating missing folder nodes from the root down.
        ' The relative path is split on backslashes and every segment but the last is a folder:
        ' "a\b\f.txt" walks or creates "a" then "b", while "f.txt" stays on the root. Compare mode
        ' marks folders of non-equal files; duplicate mode marks folders of duplicates.
        Dim VlNode, VlParent As TreeNode
        Dim VlPath() As String = VpFile.Path.Split("\"c)

        VlParent = tvwDirectory.Nodes(0)

        For VlIdx As Int32 = 0 To VlPath.Length - 2
            VlNode = SearchNode(VlParent, VlPath(VlIdx))
            ' From the first missing folder every remaining level is created at once and each new
            ' node is marked or set to image 0; folders that already existed are marked only at
            ' the end, and only the deepest one.
            If VlNode Is Nothing Then
                'Sub-directories are differents
                For VlI As Int32 = VlIdx To VlPath.Length - 2
                    VlParent = VlParent.Nodes.Add(VlPath(VlI))

                    If Not VpDoublonMode Then
                        If VpFile.Etat <> clsFile.EgStatus.Equal Then
                            GestVisibles(VlParent) 'Keep visible...
                        Else
                            VlParent.ImageIndex = 0
                        End If
                    Else
                        If VpFile.IsDoublon Then
                            GestVisibles(VlParent, 2)
                        Else
                            VlParent.ImageIndex = 0
                        End If
                    End If
                Next

                ' RefNode links the entry to its folder node; LoadLvw, ApplyRule, FileDelete and
                ' DeleteFolderIn compare against it by reference, so a rebuilt tree needs AddToTvw
                ' run again for every entry.
                VpFile.RefNode = VlParent
                Return
            End If

            VlParent = VlNode
        Next

        If Not VpDoublonMode Then
            If VpFile.Etat <> clsFile.EgStatus.Equal Then
                GestVisibles(VlParent)
            End If
        ElseIf VpFile.IsDoublon Then
            GestVisibles(VlParent, 2)
        End If

        'last entry
        VpFile.RefNode = VlParent
    End Sub

    ''' <summary>
    ''' Adds one row per file: name, date and size on source 1, then date and size on source 2. A
    ''' source-1 entry fills the left pair and, when paired, the right pair from RefFile; any other
    ''' entry leaves the left pair blank.
    ''' </summary>
    Private Sub AddToLvw(ByVal VpFile As clsFile, ByVal VpRoot As String, ByVal VpColor As Color)
        ' The icon is appended to imgIcones and the row takes the last index; LoadLvw clears both
        ' together, so the indexes stay aligned.
        imgIcones.Images.Add(clsFileCopy.GetIcon(VpRoot & VpFile.Path))
        Dim LItem As ListViewItem = lvwFiles.Items.Add(VpFile.Nom)

        'to add subitems to the main item
        With LItem
            .ImageIndex = imgIcones.Images.Count - 1
            ' The side is found by comparing the entry's root with the source-1 combo text,
            ' ignoring case.
            If VpFile.Root.ToUpper = cboSource1.Text.ToUpper Then
                .SubItems.Add(VpFile.DateModif.ToLocalTime.ToString)
                ' Sizes use integer division by 1024: 1500 bytes shows "1 Ko", 500 bytes "0 Ko".
                .SubItems.Add((VpFile.Size \ 1024).ToString & " Ko")

                'refFile is and must be of the other side.
                If Not VpFile.RefFile Is Nothing Then
                    .SubItems.Add(VpFile.RefFile.DateModif.ToLocalTime.ToString)
                    .SubItems.Add((VpFile.RefFile.Size \ 1024).ToString & " Ko")
                End If
            Else
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add(VpFile.DateModif.ToLocalTime.ToString)
                .SubItems.Add((VpFile.Size \ 1024).ToString & " Ko")
            End If

            .Tag = VpFile
            .ForeColor = VpColor
        End With
    End Sub

    ''' <summary>
    ''' Refills the file list with the entries attached to the selected tree node. In compare mode a
    ''' list-1 entry shows only if the menu for its state is ticked, coloured by state, and list-2
    ''' OnlyMe entries follow in violet. In duplicate mode only the searched side's entries flagged
    ''' IsDoublon appear. VpMustSelect, when given, selects the row with that name and scrolls to
    ''' it.
    ''' </summary>
    Private Sub LoadLvw(Optional ByVal VpMustSelect As String = "")
        Dim VlListe As ArrayList = VmListe1
        ' Tag 2 means a duplicate search ran on source 2, whose entries live in VmListe2; every
        ' other mode reads VmListe1.
        If Me.tvwDirectory.Tag = 2 Then VlListe = VmListe2

        lvwFiles.Items.Clear()
        imgIcones.Images.Clear()
        StatusText("Rassemblement...")

        For Each VlFile As clsFile In VlListe
            If VlFile.RefNode Is Me.tvwDirectory.SelectedNode Then
                If Not IsDoublonMode() Then
                    Select Case VlFile.Etat
                        ' States are those of the source-1 entry: LessRecent (red) means newer on
                        ' 2 and follows mnuRecentOn2, MostRecent (blue) newer on 1, OnlyMe (green)
                        ' only on 1, Equal (black).
                        Case clsFile.EgStatus.LessRecent 'Rouge
                            If Not mnuRecentOn2.Checked Then Continue For
                            AddToLvw(VlFile, cboSource1.Text, Color.Red)
                        Case clsFile.EgStatus.MostRecent   'bleus
                            If Not mnuRecentOn1.Checked Then Continue For
                            AddToLvw(VlFile, cboSource1.Text, Color.Blue)
                        Case clsFile.EgStatus.OnlyMe   'vert
                            If Not mnuNewOn1.Checked Then Continue For
                            AddToLvw(VlFile, cboSource1.Text, Color.Green)
                        Case clsFile.EgStatus.Equal    'noirs
                            If Not mnuEquals.Checked Then Continue For
                            AddToLvw(VlFile, cboSource1.Text, Color.Black)
                    End Select
                Else
                    If VlFile.IsDoublon Then
                        ' The icon root follows the searched side so GetIcon reads the real file.
                        AddToLvw(VlFile, IIf(Me.tvwDirectory.Tag = 2, cboSource2.Text, cboSource1.Text), Color.Black)
                    End If
                End If
            End If
        Next

        'additions only from right.
        If Not IsDoublonMode() Then
            ' Files found only on source 2 exist only in VmListe2, so they are added from there.
            For Each VlFile As clsFile In VmListe2
                If VlFile.RefNode Is Me.tvwDirectory.SelectedNode And VlFile.Etat = clsFile.EgStatus.OnlyMe And mnuNewOn2.Checked Then
                    AddToLvw(VlFile, cboSource2.Text, Color.Violet)
                End If
            Next
        End If

        ' Rows whose name differs are deselected, so only rows carrying that name stay selected.
        If VpMustSelect <> "" Then
            For Each itm As ListViewItem In lvwFiles.Items
                If itm.Text = VpMustSelect Then
                    itm.Selected = True
                    lvwFiles.EnsureVisible(lvwFiles.Items.IndexOf(itm))
                Else
                    itm.Selected = False
                End If
            Next
        End If

        StatusText()
    End Sub

    'do the comparaison between 2 directories
    Public Function GoCompare(ByVal VpEmpreinteDir As String) As Boolean
        ' Fills VmListe1 from source 1 and VmListe2 from source 2, or from a snapshot file when
        ' VpEmpreinteDir is given. It then pairs entries with the same relative path, sets their
        ' states and rebuilds the tree, and without a snapshot argument it also saves list 1 as
        ' the new snapshot. It returns False on cancel or when CheckSources refuses the counts,
        ' before the tree is touched.
        Dim VlSource1 As New DirectoryInfo(cboSource1.Text)
        Dim VlSource2 As DirectoryInfo
        Dim VlFile1 As FileStream
        Dim VlFile1Pos, VlFile2Pos As clsFile
        Dim VlI As Int64
        Dim VlIgnoreLinks As Boolean = Options.VgSettings.IgnoreSymlink
        Dim VlJ, VlK As Int64
        Dim VlReader As XmlTextReader
        Dim VlDirection As Integer
        Dim VlWrite1 As XmlTextWriter
        Dim VlSerialize As XmlSerializer
        Dim VlTimeOffset As Int32 = Options.VgSettings.TimeOffset
        ' With Casse on, paths match ordinally and case-sensitively; with it off, case is ignored.
        Dim VlCodeCasse As StringComparison = IIf(Options.VgSettings.Casse, StringComparison.Ordinal, _
            StringComparison.OrdinalIgnoreCase)

        ' The extra type lets the serializer write and read clsFile items held in the untyped
        ' ArrayList.
        VlSerialize = New XmlSerializer(GetType(ArrayList), New Type() {GetType(clsFile)})

        VlK = 0
        VlDirection = 1
        ' Both lists are emptied first; in snapshot mode VmListe2 is then replaced whole by the
        ' deserialised list.
        VmListe1.Clear()
        VmListe2.Clear()

        'Browse the structure &  empreinte
        GestBar(prgAvance, -1, True)
        StatusText("Arborescence de la source 1...")
        ' CountDirectories gives the progress maximum before RecurSearch walks the tree.
        GestBar(prgAvance, CountDirectories(VlSource1, True), False)
        StatusText("Lecture de la source 1...")
        RecurSearch(VlSource1, VlSource1.FullName, VmListe1, VlIgnoreLinks, prgAvance)

        ' With no snapshot path this is a normal two-folder compare; the snapshot of source 1 is
        ' written before source 2 is read, so it records source 1 as read in this run.
        If VpEmpreinteDir = "" Then
            StatusText("Empreinte de la source 1...")
            ' The snapshot name is the full path of source 1 without ":", "\" and "/", e.g. "C:\Data\"
            ' gives "CData.xml" under SyncMX in the user's documents folder. SauvDiff builds the
            ' same name, so both formulas must stay identical.
            VlFile1 = New FileStream(Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), _
                                                "SyncMX"), _
                                      VlSource1.FullName.Replace(":", "").Replace("\", "").Replace("/", "") & ".xml"), _
                          FileMode.Create)
            ' The Finally block closes writer and stream even when serialisation throws.
            VlWrite1 = New XmlTextWriter(VlFile1, Nothing)
            Try
                VlSerialize.Serialize(VlWrite1, VmListe1)
            Finally
                VlWrite1.Close()
                VlFile1.Close()
            End Try

            ' Cancel is checked after each reading phase here and at every step of the pairing
            ' loop.
            If VgCancel Then Return False

            ' La source 2 n'est lue qu'ici : la sauvegarde différentielle, comparée à l'empreinte, s'en passe.
            VlSource2 = New DirectoryInfo(cboSource2.Text)
            GestBar(prgAvance, -1, True)
            StatusText("Arborescence de la source 2...")
            GestBar(prgAvance, CountDirectories(VlSource2, True), False)
            StatusText("Lecture de la source 2...")
            RecurSearch(VlSource2, VlSource2.FullName, VmListe2, VlIgnoreLinks, prgAvance)

            If VgCancel Then Return False
        Else
            StatusText("Rechargement de l'empreinte...")
            ' Snapshot mode: the file saved by an earlier compare is loaded as list 2, so source 1
            ' is compared with its own earlier state.
            VlFile1 = New FileStream(VpEmpreinteDir, FileMode.Open)
            VlReader = New XmlTextReader(VlFile1)
            ' With XmlResolver set to Nothing the reader resolves no external resource named in
            ' the file.
            VlReader.XmlResolver = Nothing

            Try
                ' Deserialize returns Object, which is assigned to the ArrayList field through a
                ' late-bound conversion.
                VmListe2 = VlSerialize.Deserialize(VlReader)
            Finally
                VlReader.Close()
                VlFile1.Close()
            End Try
        End If

        'Begin comparaison
        StatusText("Comparaison...")

        'Check sources accord !
        If CheckSources(Me, VmListe1.Count, VmListe2.Count) = False Then Return False

        ' The bar's maximum is the number of list-1 entries, stepped once per entry at the end of
        ' the outer loop.
        GestBar(prgAvance, VmListe1.Count, False)
        ' The inner search runs from the front of list 2 and, once VlI passes half of list 1, from
        ' the back instead. With 10 entries the switch happens at VlI 6, since 6 > 10 / 2; with 9
        ' entries it happens at VlI 5, because the division is not integral. When both lists share
        ' an order, late entries are met sooner from the end.
        VlJ = VmListe2.Count - 1

        For VlI = 0 To VmListe1.Count - 1
            If VgCancel Then Return False

            VlFile1Pos = DirectCast(VmListe1.Item(VlI), clsFile)

            ' The VlDirection test makes the switch happen once only.
            If VlDirection = 1 AndAlso VlI > VmListe1.Count / 2 Then
                VlK = VmListe2.Count - 1
                VlJ = 0
                VlDirection = -1
            End If

            ' With list 2 empty the range is 0 to -1 upward or -1 to 0 downward, neither of which
            ' runs, so every list-1 entry keeps its state.
            For VlFirstJ As Int64 = VlK To VlJ Step VlDirection
                VlFile2Pos = DirectCast(VmListe2.Item(VlFirstJ), clsFile)

                ' The first match ends the search, so if list 2 held two entries equal under the
                ' chosen comparison only the first found is paired.
                If String.Equals(VlFile1Pos.Path, VlFile2Pos.Path, VlCodeCasse) Then
                    If Options.VgSettings.Critere = Options.eCritere.DateModification Then
                        ' TimeOffset shifts source 2 by whole hours and TimeTolerance is in seconds.
                        ' Example: offset 1, tolerance 2, file 1 at 12:00:00 and file 2 at 10:59:59
                        ' gives a difference of 1 s, inside ±2 s, so both become Equal.
                        Dim VlDelta As Int64 = VlFile1Pos.DateModif.Ticks - (VlFile2Pos.DateModif.Ticks + (TimeSpan.TicksPerHour * VlTimeOffset))

                        ' Both bounds are strict, so a delta exactly equal to the tolerance still
                        ' counts as Equal; with tolerance 0 only identical ticks after the offset
                        ' are Equal.
                        If VlDelta < -TimeSpan.TicksPerSecond * Options.VgSettings.TimeTolerance Then
                            VlFile1Pos.Etat = clsFile.EgStatus.LessRecent
                            VlFile2Pos.Etat = clsFile.EgStatus.MostRecent
                        ElseIf VlDelta > TimeSpan.TicksPerSecond * Options.VgSettings.TimeTolerance Then
                            VlFile1Pos.Etat = clsFile.EgStatus.MostRecent
                            VlFile2Pos.Etat = clsFile.EgStatus.LessRecent
                        Else
                            VlFile1Pos.Etat = clsFile.EgStatus.Equal
                            VlFile2Pos.Etat = clsFile.EgStatus.Equal
                            ' Only an equal pair is forced to DoNothing here; a differing pair
                            ' keeps whatever rule the list-1 entry already had.
                            VlFile1Pos.Rule = clsFile.EgRule.DoNothing 'Nothing to copy
                        End If
                    Else
                        ' Size criterion: the larger file counts as the more recent, e.g. 2048
                        ' bytes against 1024 makes file 1 MostRecent.
                        If VlFile1Pos.Size > VlFile2Pos.Size Then
                            VlFile1Pos.Etat = clsFile.EgStatus.MostRecent
                            VlFile2Pos.Etat = clsFile.EgStatus.LessRecent
                        ElseIf VlFile1Pos.Size < VlFile2Pos.Size Then
                            VlFile1Pos.Etat = clsFile.EgStatus.LessRecent
                            VlFile2Pos.Etat = clsFile.EgStatus.MostRecent
                        Else
                            'equal
                            VlFile1Pos.Etat = clsFile.EgStatus.Equal
                            VlFile2Pos.Etat = clsFile.EgStatus.Equal
                            VlFile1Pos.Rule = clsFile.EgRule.DoNothing 'Nothing to copy
                        End If
                    End If

                    ' The list-2 side of every pair gets DoNothing, so BuildArrays takes a pair's
                    ' action from the list-1 entry alone.
                    VlFile2Pos.Rule = clsFile.EgRule.DoNothing
                    ' Only the list-1 entry points at its partner; list-2 entries get no link back
                    ' here.
                    VlFile1Pos.RefFile = VlFile2Pos
                    Exit For
                End If
            Next
            GestBar(prgAvance, -1, False)
        Next

        'Build the tree
        GestBar(prgAvance, -1, True)
        lvwFiles.Items.Clear()
        tvwDirectory.Nodes.Clear()
        ' Nodes(0), named CgRacine, is the root from which AddToTvw and LvwToRep start; the Tag of
        ' 0 set next marks compare mode.
        tvwDirectory.Nodes.Add(CgRacine)

        'Start with this side
        tvwDirectory.Tag = 0
        StatusText("Arborescence...")
        ' Every list-1 entry goes into the tree, but from list 2 only OnlyMe entries, since a
        ' paired list-2 entry shares its folder with its list-1 partner.
        For Each VlFile As clsFile In VmListe1
            AddToTvw(VlFile)
        Next
        'Only additions from the other side...
        For Each VlFile As clsFile In VmListe2
            If VlFile.Etat = clsFile.EgStatus.OnlyMe Then AddToTvw(VlFile)
        Next

        'finish...
        prgAvance.Visible = False
        ' The taskbar progress is hidden together with the progress bar.
        VgBar.ShowInTaskbar = False
        StatusText()
        Return True
    End Function

    Public Function GoCompare() As Boolean
        ' A plain compare of both folders, which also writes a fresh snapshot of source 1.
        Return GoCompare("")
    End Function

    ''' <summary>
    ''' Starts a compare when both combos hold text and records the pair in their Tags;
    ''' CboSourceSelectionChangeCommitted later enables synchronisation only while the selected
    ''' items match these Tags.
    ''' </summary>
    Private Sub InitCompare()
        If cboSource1.Text.Trim = "" Or _
            cboSource2.Text.Trim = "" Then Return

        'init
        cboSource1.Tag = cboSource1.Text
        cboSource2.Tag = cboSource2.Text
        ' Clears the shared cancel flag that an earlier run may have left set.
        VgCancel = False

        'add this to the combo's list
        Fige(True, True)
        ' The trailing backslash is forced because every full path is built by concatenating root
        ' and relative path, e.g. "D:\Data\" & "a\f.txt".
        CboSourceLeave(Me.cboSource1, Nothing)
        CboSourceLeave(Me.cboSource2, Nothing)

        'begin compare
        If GoCompare() Then
            ' Success unlocks synchronisation, tree and report; failure uses Fige(False, False),
            ' which keeps them locked.
            Fige(False, True)
            ShowReport()

            'auto show ?
            If Options.VgSettings.AutoShow Then
                grpReport.Visible = True
                grpRule.Visible = False
                grpLog.Visible = False
            End If
        Else
            Fige(False, False)
            StatusText()
        End If
    End Sub

    ''' <summary>
    ''' Chain mode (Tag True, set by the chain menu) runs after each synchronisation. Both combos
    ''' move to their next item and a new compare starts, and when either combo is on its last item
    ''' the chain ends with a message.
    ''' </summary>
    Private Sub ManageChain()
        'On stoppe le massacre dès la fin de l'arborescence...
        If mnuCompareChain.Tag Then
            ' With four items in each combo, pairs 1, 2 and 3 run in turn; at index 3 the test 3 <
            ' 3 fails and the chain stops.
            If cboSource1.SelectedIndex < cboSource1.Items.Count - 1 And cboSource2.SelectedIndex < cboSource2.Items.Count - 1 Then
                cboSource1.SelectedIndex += 1
                cboSource2.SelectedIndex += 1

                InitCompare()
            Else
                ShowInformation("Terminé !")
            End If
        End If
    End Sub

#End Region

#Region "Find doublons"
    ''' <summary>
    ''' Reads one source into VpListe and groups entries whose strings from GetListeString are
    ''' equal. Every pair i &lt; j is checked, so the work grows with the square of the file count.
    ''' Each group is a clsDoublon rooted at its lowest index. The tree is then rebuilt in duplicate
    ''' mode with VpTag (1 or 2), and the grid lists the groups by size.
    ''' </summary>
    Private Sub FindDoublons(ByVal VpPath As String, ByRef VpListe As ArrayList, ByVal VpTag As Int32)
        Dim VlDirInfo As New DirectoryInfo(VpPath), VlFile1Pos, VlFile2Pos As clsFile
        Dim VlRes As clsDoublon, VlDoublons As New ArrayList, VlHandledDoublons As New ArrayList
        Dim VlI, VlJ As Int64
        Dim VlTab() As String
        Dim VlTotal As Int64
        ' Largest group size seen, starting at the smallest possible group of 2; ShowDoublons
        ' makes one section per size up to it.
        Dim VlMax As Int32 = 2

        'begin compare
        VpListe.Clear()
        StatusText("Arborescence de la source...")
        GestBar(prgAvance, CountDirectories(VlDirInfo, True), False)
        StatusText("Lecture de la source...")
        RecurSearch(VlDirInfo, VlDirInfo.FullName, VpListe, Options.VgSettings.IgnoreSymlink, prgAvance)

        'Begin comparaison
        StatusText("Comparaison...")
        VlTotal = VpListe.Count - 1
        ' The string array is indexed like VpListe, so VlTab(i) and VpListe(i) describe the same
        ' file.
        VlTab = GetListeString(VpListe)

        GestBar(prgAvance, VpListe.Count, False)
        For VlI = 0 To VlTotal
            VlRes = Nothing

            For VlJ = VlI + 1 To VlTotal
                If VlTab(VlI) = VlTab(VlJ) Then
                    'begin the compare
                    VlFile1Pos = DirectCast(VpListe(VlI), clsFile)
                    VlFile2Pos = DirectCast(VpListe(VlJ), clsFile)

                    If Options.VgSettings.MatchSize = False Or _
                        VlFile1Pos.Size = VlFile2Pos.Size Then

                        'Add the root doublon one time only...
                        If VlHandledDoublons.IndexOf(VlJ) < 0 Then
                            'Build this doublon and handle this dup

                            If VlRes Is Nothing Then
                                ' The first match for i creates the group with both files and the
                                ' root of file i; later matches are added to it and may raise
                                ' VlMax.
                                VlRes = New clsDoublon(VlFile1Pos, VlFile2Pos, VlFile1Pos.Root)
                                VlDoublons.Add(VlRes)
                            Else
                                VlRes.AddDoublon(VlFile2Pos)
                                If VlRes.Groupe.Count > VlMax Then VlMax = VlRes.Groupe.Count
                            End If
                            ' Example with entries 0, 1 and 2 all equal: at i 0 the group (0, 1)
                            ' is built, 2 is added, and 1 and 2 are recorded as handled; at i 1
                            ' the pair (1, 2) is skipped because 2 is handled, so no second group
                            ' appears.
                            VlHandledDoublons.Add(VlJ)
                        End If
                        ' IsDoublon is set even for pairs already grouped, so every member of a
                        ' group is flagged for the tree and the list.
                        VlFile1Pos.IsDoublon = True
                        VlFile2Pos.IsDoublon = True
                    End If
                End If
            Next
            GestBar(prgAvance, -1, False)
        Next

        'finish...
        prgAvance.Visible = False
        VgBar.ShowInTaskbar = False
        lvwFiles.Items.Clear()
        tvwDirectory.Nodes.Clear()
        ' The tree is rebuilt from scratch so only the searched source's folders appear; the Tag
        ' set next switches IsDoublonMode on.
        tvwDirectory.Nodes.Add(CgRacine)

        'Start with this side
        tvwDirectory.Tag = VpTag
        StatusText("Arborescence...")
        For Each VlFile1Pos In VpListe
            AddToTvw(VlFile1Pos, True)
        Next

        'Finish
        StatusText()
        ' The group grid replaces the compare report in the same control.
        ShowDoublons(VlDoublons, VlMax)

        'auto show ?
        If Options.VgSettings.AutoShow Then
            grpReport.Visible = True
            grpRule.Visible = False
            grpLog.Visible = False
        End If
    End Sub

#End Region

    'Apply rules
    Private Sub ApplyRule(ByVal VpRule As clsFile.EgRule, ByVal VpNode As TreeNode, ByVal VpRecurse As Boolean)
        ' Sets VpRule on every entry of both lists whose folder node is VpNode, then on the
        ' entries of every subfolder when VpRecurse is True; files are matched by node reference.
        Dim VlFile1Pos, VlFile2Pos As clsFile

        For Each VlFile1Pos In VmListe1
            If VlFile1Pos.RefNode Is VpNode Then VlFile1Pos.Rule = VpRule
        Next
        For Each VlFile2Pos In VmListe2
            If VlFile2Pos.RefNode Is VpNode Then VlFile2Pos.Rule = VpRule
        Next

        'And browse his sons
        If VpRecurse Then
            For Each VlSubNode As TreeNode In VpNode.Nodes
                ApplyRule(VpRule, VlSubNode, VpRecurse)
            Next
        End If
    End Sub

    'Apply a local rule on all the lvwFiles
    Private Sub ApplyLocalRule(ByVal VpRule As clsFile.EgRule)
        ' Acts on the rows currently listed, so the state filters decide which files change; the
        ' row Tag is read late-bound as the clsFile entry.
        For Each VlItem As ListViewItem In lvwFiles.Items
            VlItem.Tag.Rule = VpRule
        Next
    End Sub

    Private Sub FileRule(ByVal VpRule As clsFile.EgRule)
        ' Only the first selected row receives the rule.
        If lvwFiles.SelectedItems.Count > 0 Then
            Dim VlFile As clsFile = DirectCast(lvwFiles.SelectedItems(0).Tag, clsFile)
            VlFile.Rule = VpRule
        End If
    End Sub

    'Force dates from #2 on #1
    Private Sub ForceDates()
        ' For each listed file that has a counterpart, sets its date to the counterpart's through
        ' SetDateModif and marks both entries Equal with nothing to do. Rows without RefFile, such
        ' as files only on source 2, are left alone. The list is reloaded so the filters apply to
        ' the new Equal states.
        Dim VlFile As clsFile, VlView As ListViewItem

        For Each VlView In lvwFiles.Items
            VlFile = DirectCast(VlView.Tag, clsFile)

            If VlFile.RefFile IsNot Nothing Then
                VlFile.SetDateModif(VlFile.RefFile.DateModif, "")
                VlView.ForeColor = Color.Black

                VlFile.Etat = clsFile.EgStatus.Equal
                VlFile.RefFile.Etat = clsFile.EgStatus.Equal
                VlFile.Rule = clsFile.EgRule.DoNothing
            End If
        Next

        LoadLvw()
    End Sub

    'Force dates from #2 on #1 recursively
    Private Sub ForceDatesR()
        Dim VlFile As clsFile
        ' Works like ForceDates on every list-1 entry whose relative path starts with the selected
        ' folder's path, skipping pairs whose dates are already identical. Dates are compared
        ' exactly, without the tolerance or offset GoCompare uses, and the tree and list are not
        ' refreshed.
        Dim VlPath As String = GetPathFromNode(Me.tvwDirectory.SelectedNode)

        For Each VlFile In VmListe1
            If VlFile.Path.StartsWith(VlPath) AndAlso VlFile.RefFile IsNot Nothing AndAlso _
                DateTime.Compare(VlFile.DateModif, VlFile.RefFile.DateModif) <> 0 Then

                VlFile.SetDateModif(VlFile.RefFile.DateModif, "")
                VlFile.Etat = clsFile.EgStatus.Equal
                VlFile.RefFile.Etat = clsFile.EgStatus.Equal
                VlFile.Rule = clsFile.EgRule.DoNothing
            End If
        Next

        ShowInformation("Terminé !")
    End Sub

    'Assign a permanent rule recursively
    Private Sub PermanentRuleR(ByVal VpSender As String)
        ' The clicked menu's Name picks the rule, and a name not listed gives Unknown; the rule is
        ' stored for the whole folder path through AddToPermanentRulesDir.
        Dim VlPath As String = GetPathFromNode(Me.tvwDirectory.SelectedNode)
        Dim VlRule As clsFile.EgRule

        Select Case VpSender
            Case "mnuDoNothingPermanent"
                VlRule = clsFile.EgRule.DoNothing
            Case "mnuMostRecentPermanent"
                VlRule = clsFile.EgRule.Copy
            Case "mnuLessRecentPermanent"
                VlRule = clsFile.EgRule.KeepLessRecent
            Case "mnuDeletePermanent"
                VlRule = clsFile.EgRule.Delete
            Case Else
                VlRule = clsFile.EgRule.Unknown
        End Select

        AddToPermanentRulesDir(VlPath, VlRule)
        ShowInformation("Terminé !")
    End Sub

    'Force the current date on the orphan files...
    Private Sub ForceDates2()
        ' Only listed OnlyMe files change; they get the current time, and the entry's root is
        ' passed, unlike ForceDates, which passes an empty root.
        Dim VlFile As clsFile, VlView As ListViewItem

        For Each VlView In lvwFiles.Items
            VlFile = DirectCast(VlView.Tag, clsFile)

            If VlFile.Etat = clsFile.EgStatus.OnlyMe Then
                VlFile.SetDateModif(DateTime.Now, VlFile.Root)
            End If
        Next

        LoadLvw()
    End Sub

    Private Sub DeleteSelection()
        ' Deletes every listed file, not only the selected rows, and its paired counterpart on the
        ' other source, then drops both entries from the shared lists; tree nodes stay, only the
        ' list is cleared.
        Dim VlFile As clsFile, VlView As ListViewItem

        For Each VlView In lvwFiles.Items
            VlFile = DirectCast(VlView.Tag, clsFile)
            clsFile.SecureDelete(VlFile.Root + VlFile.Path)

            'secure delete...
            If VlFile.RefFile IsNot Nothing Then
                clsFile.SecureDelete(VlFile.RefFile.Root + VlFile.RefFile.Path)
                VmListe1.Remove(VlFile.RefFile)
                VmListe2.Remove(VlFile.RefFile)
            End If
            VmListe1.Remove(VlFile)
            VmListe2.Remove(VlFile)
        Next

        lvwFiles.Items.Clear()
    End Sub

    Private Sub DeleteFolderIn(ByVal VpListe As ArrayList, ByVal VpRoot As String)
        ' The root node cannot be deleted this way.
        If tvwDirectory.SelectedNode Is tvwDirectory.Nodes(0) Then Return
        ' Entries under the selected node are removed while a copy of the list is enumerated,
        ' since changing the enumerated ArrayList would throw. The folder is then deleted from
        ' disk with all its contents, and MnuDeleteDirActivate calls this once per source before
        ' removing the node.
        Dim VlDir As String

        'Don't test the root directory in this case
        For Each VlFile As clsFile In VpListe.Clone
            If VlFile.RefNode IsNot Nothing Then
                If IsDescendent(VlFile.RefNode, tvwDirectory.SelectedNode) Then VpListe.Remove(VlFile)
            End If
        Next

        VlDir = VpRoot + GetPathFromNode(tvwDirectory.SelectedNode)
        If Directory.Exists(VlDir) Then
            Directory.Delete(VlDir, True)
        End If
    End Sub

    'Build arrays
    Private Sub BuildArrays(ByRef VpFiles12 As ArrayList, ByRef VpFiles21 As ArrayList, _
                            ByRef VpDelFiles As ArrayList, ByRef VpListe As ArrayList, _
                            Optional ByVal VpForReport As Boolean = False)
        ' Sorts one list's entries into copy and delete lists by rule and state. The copy lists
        ' are named from the scanned list's side: VpFiles12 means "send to the other side". Copy
        ' sends a MostRecent or OnlyMe file out and otherwise takes the other side's copy, and
        ' KeepLessRecent does the reverse. For example, a list-1 MostRecent file with Copy goes to
        ' VpFiles12, but with KeepLessRecent it goes to VpFiles21, so the older source-2 copy
        ' overwrites it. DoNothing and Unknown add nothing.
        Dim VlObj As Object

        For Each VlFile As clsFile In VpListe
            ' Report callers need the entries for their size and path; LaunchSynchro needs plain
            ' relative paths for its String arrays.
            VlObj = IIf(VpForReport, VlFile, VlFile.Path)

            Select Case VlFile.Rule
                Case clsFile.EgRule.Copy
                    If VlFile.Etat = clsFile.EgStatus.MostRecent Or _
                        VlFile.Etat = clsFile.EgStatus.OnlyMe Then
                        VpFiles12.Add(VlObj)
                    Else
                        ' An Equal or LessRecent file with Copy lands here, so Copy on an equal
                        ' file takes the other side's copy.
                        VpFiles21.Add(VlObj)
                    End If
                Case clsFile.EgRule.KeepLessRecent
                    If VlFile.Etat = clsFile.EgStatus.MostRecent Or _
                        VlFile.Etat = clsFile.EgStatus.OnlyMe Then
                        VpFiles21.Add(VlObj)
                    Else
                        VpFiles12.Add(VlObj)
                    End If
                Case clsFile.EgRule.Delete
                    VpDelFiles.Add(VlObj)
            End Select
        Next
    End Sub

    Private Function CountBytes(ByVal VpArray As ArrayList) As Int64
        ' Sums the Size of every item through late binding, so the list must hold objects with
        ' Size, such as clsFile or clsDoublon, not path strings.
        Dim VlI As Int64 = 0
        Dim VlObj As Object

        For Each VlObj In VpArray
            VlI += VlObj.Size
        Next
        Return VlI
    End Function

    Private Function WriteBytes(ByVal VpArray1 As ArrayList, Optional ByVal VpArray2 As ArrayList = Nothing) As String
        ' Shows whole megabytes once at least one is reached and kilobytes otherwise, both by
        ' integer division: 3 500 000 bytes gives "3 Mo", 900 000 bytes "878 Ko".
        Dim VlI As Int64 = CountBytes(VpArray1)
        Dim VlJ As Int32

        If VpArray2 IsNot Nothing Then VlI += CountBytes(VpArray2)

        VlJ = VlI \ 1048576
        If VlJ > 0 Then Return VlJ.ToString & " Mo"
        Return (VlI \ 1024).ToString & " Ko"
    End Function

    Private Sub SectionTitle(ByVal VpTitle As String)
        ' Appends a yellow title row; the second cell is set only when ShowSize gives the grid a
        ' second column.
        grdReport.Rows.Insert(grdReport.RowsCount)

        Dim laCell As New SourceGrid2.Cells.Real.Cell(VpTitle)
        laCell.BackColor = Color.Yellow
        grdReport(grdReport.RowsCount - 1, 0) = laCell

        If Options.VgSettings.ShowSize Then
            laCell = New SourceGrid2.Cells.Real.Cell(Nothing)
            laCell.BackColor = Color.Yellow
            grdReport(grdReport.RowsCount - 1, 1) = laCell
        End If
    End Sub

    ''' <summary>
    ''' Adds one row per entry, with its relative path in column 0 tagged with the source root. All
    ''' rows share one behaviour model wired to the double-click and right-click handlers, and an
    ''' empty list still gets its title row, which SortGrid's row arithmetic counts on.
    ''' </summary>
    Private Sub ReportSection(ByVal VpTitle As String, ByVal VpCollec As ArrayList, ByVal VpSourceConcerned As String)
        Dim VlCell As SourceGrid2.Cells.Real.Cell

        'Create a model to handle click
        Dim MyEvents As New SourceGrid2.BehaviorModels.CustomEvents
        AddHandler MyEvents.DoubleClick, AddressOf CellDoubleClick
        AddHandler MyEvents.MouseUp, AddressOf CellMouseUp

        SectionTitle(VpTitle)

        'Add action
        With grdReport
            Dim VlFile As clsFile

            For Each VlFile In VpCollec
                grdReport.Rows.Insert(grdReport.RowsCount)

                VlCell = New SourceGrid2.Cells.Real.Cell(VlFile.Path)
                VlCell.Tag = VpSourceConcerned
                VlCell.Behaviors.Add(MyEvents)
                grdReport(grdReport.RowsCount - 1, 0) = VlCell

                If Options.VgSettings.ShowSize Then
                    grdReport(grdReport.RowsCount - 1, 1) = New SourceGrid2.Cells.Real.Cell((VlFile.Size \ 1024).ToString & " Ko")
                End If
            Next
        End With
    End Sub

    'Header of grid layout
    Private Sub ReportHeader(ByVal VpFiles12 As ArrayList, Optional ByVal VpFiles21 As ArrayList = Nothing, _
                             Optional ByVal VpDelFiles1 As ArrayList = Nothing, Optional ByVal VpDelFiles2 As ArrayList = Nothing)
        ' Inserts two rows at the very top: column titles that sort on click, then totals. With
        ' VpFiles21 given, it counts the files in all four lists but sizes only the two copy
        ' lists. Without it, VpFiles12 holds duplicate groups, which are counted as groups and
        ' sized through each group's Size.
        Dim VlCell As SourceGrid2.Cells.Real.Cell
        Dim MyEvents As New SourceGrid2.BehaviorModels.CustomEvents
        AddHandler MyEvents.Click, AddressOf CellMouseClick

        With grdReport
            .Rows.Insert(0)

            VlCell = New SourceGrid2.Cells.Real.Cell("Total des fichiers concernés")
            VlCell.BackColor = Color.LightBlue
            VlCell.Behaviors.Add(MyEvents)
            grdReport(0, 0) = VlCell

            VlCell = New SourceGrid2.Cells.Real.Cell("Taille")
            VlCell.BackColor = Color.LightBlue
            VlCell.Behaviors.Add(MyEvents)
            grdReport(0, 1) = VlCell

            .Rows.Insert(1)
            If VpFiles21 IsNot Nothing Then
                VlCell = New SourceGrid2.Cells.Real.Cell((VpFiles12.Count + VpFiles21.Count + VpDelFiles1.Count + VpDelFiles2.Count).ToString & " fichiers à synchroniser")
            Else
                VlCell = New SourceGrid2.Cells.Real.Cell(VpFiles12.Count.ToString & " groupes recensés")
            End If
            grdReport(1, 0) = VlCell

            'count total volume...
            If VpFiles21 IsNot Nothing Then
                VmVolume = WriteBytes(VpFiles12, VpFiles21)
            Else
                VmVolume = WriteBytes(VpFiles12)
            End If

            VlCell = New SourceGrid2.Cells.Real.Cell(VmVolume)
            grdReport(1, 1) = VlCell
        End With
    End Sub

    'Show a report
    Private Sub ShowReport()
        'File10 = files sur #1, à envoyer sur #2...
        Dim VlFiles10, VlFiles01 As New ArrayList
        ' Rebuilds the report grid from the current rules. It builds four lists from both sides
        ' and keeps their counts in the grid Tag for SortGrid. It adds a header when ShowSize is
        ' on, then one section per list in a fixed order.
        Dim VlDelFiles1, VlDelFiles2 As New ArrayList

        'Clean grid...
        With grdReport
            If .Rows.Count > 0 Then
                .Rows.RemoveRange(0, .Rows.Count)
            End If
            .ColumnsCount = IIf(Options.VgSettings.ShowSize, 2, 1)

            'build...
            StatusText("Construction des actions...")
            BuildArrays(VlFiles10, VlFiles01, VlDelFiles1, VmListe1, True)
            ' The second call swaps the copy lists, so list-2 entries that send to 1 land in
            ' VlFiles01 and those that take from 1 land in VlFiles10.
            BuildArrays(VlFiles01, VlFiles10, VlDelFiles2, VmListe2, True)
            grdReport.Tag = New clsGrdInfo(VlFiles10.Count, VlFiles01.Count, VlDelFiles1.Count, VlDelFiles2.Count)
            If Options.VgSettings.ShowSize Then ReportHeader(VlFiles10, VlFiles01, VlDelFiles1, VlDelFiles2)

            'add action
            StatusText("Construction de la grille...")
            ReportSection("Fichiers à copier de 1 vers 2", VlFiles10, cboSource1.Text)
            ReportSection("Fichiers à copier de 2 vers 1", VlFiles01, cboSource2.Text)
            ReportSection("Fichiers à supprimer sur 1", VlDelFiles1, cboSource1.Text)
            ReportSection("Fichiers à supprimer sur 2", VlDelFiles2, cboSource2.Text)
            .AutoSize()
        End With

        ' Sets the starting sort direction, which each header click then flips.
        grpReport.Tag = True

        StatusText()
    End Sub

    ''' <summary>
    ''' Lists duplicate groups by size, with one titled section for each size from 2 to VpMax. Each
    ''' row shows the first member's path and carries its clsDoublon in the Tag for the right-click
    ''' menu. A section with no groups has its title row removed again, so groups of 2 and 4 give no
    ''' section for 3.
    ''' </summary>
    Private Sub ShowDoublons(ByRef VpDoublons As ArrayList, ByVal VpMax As Int32)
        Dim VlCell As SourceGrid2.Cells.Real.Cell
        Dim VlAdd As Boolean = True

        'Create a model to handle right click
        Dim MyEvents As New SourceGrid2.BehaviorModels.CustomEvents
        AddHandler MyEvents.MouseUp, AddressOf CellMouseUp2

        'Clean grid...
        With grdReport
            If .Rows.Count > 0 Then
                .Rows.RemoveRange(0, .Rows.Count)
            End If
            .ColumnsCount = IIf(Options.VgSettings.ShowSize, 2, 1)
            If Options.VgSettings.ShowSize Then ReportHeader(VpDoublons)

            'add action
            StatusText("Construction de la grille...")
            Dim VlDoublon As clsDoublon

            For VlI As Int32 = 2 To VpMax
                SectionTitle("Groupes de " & VlI.ToString & " éléments")
                VlAdd = True

                For Each VlDoublon In VpDoublons
                    If VlDoublon.Groupe.Count = VlI Then
                        .Rows.Insert(.RowsCount)
                        VlCell = New SourceGrid2.Cells.Real.Cell(VlDoublon.GetDoublon(0).Path)
                        VlCell.Tag = VlDoublon
                        VlCell.Behaviors.Add(MyEvents)
                        grdReport(.RowsCount - 1, 0) = VlCell

                        If Options.VgSettings.ShowSize Then
                            grdReport(.RowsCount - 1, 1) = New SourceGrid2.Cells.Real.Cell((VlDoublon.Size \ 1024).ToString & " Ko")
                        End If
                        VlAdd = False
                    End If
                Next

                'Is Duplicata group empty ? Yup... Remove header...
                If VlAdd Then .Rows.Remove(.RowsCount - 1)
            Next

            .AutoSize()
        End With

        StatusText()
    End Sub

    'Sort
    Private Sub SortGrid(ByVal VpKey As Int32)
        ' Sorts each section's rows separately, using the counts stored by ShowReport and the
        ' layout: header rows 0 and 1, then a title and its files for each section. Example with
        ' 2, 1, 0 and 3 files: the sections span rows 3-4, 6-6, 8-7 and 9-11, and SortGridSection
        ' skips the single-row and empty ranges.
        Dim VlInfo As clsGrdInfo = DirectCast(grdReport.Tag, clsGrdInfo)

        'OK, do the multiple Sort now...
        SortGridSection(3, VlInfo.Files12 + 2, VpKey)
        SortGridSection(VlInfo.Files12 + 4, VlInfo.Files12 + VlInfo.Files21 + 3, VpKey)
        SortGridSection(VlInfo.Files12 + VlInfo.Files21 + 5, VlInfo.Files12 + VlInfo.Files21 + VlInfo.DelFiles1 + 4, VpKey)
        SortGridSection(VlInfo.Files12 + VlInfo.Files21 + VlInfo.DelFiles1 + 6, VlInfo.Files12 + VlInfo.Files21 + VlInfo.DelFiles1 + VlInfo.DelFiles2 + 5, VpKey)
    End Sub

    Private Sub SortGridSection(ByVal VpStart As Int32, ByVal VpStop As Int32, ByVal VpKey As Int32)
        ' A range of one row or none has nothing to sort.
        If VpStop <= VpStart Then Return
        ' Column 1 holds "N Ko" text, so it sorts with clsSizeComparer, while column 0 uses the
        ' grid's default order; grpReport.Tag supplies the direction.
        grdReport.SortRangeRows(New SourceGrid2.Range(New SourceGrid2.Position(VpStart, 0), _
            New SourceGrid2.Position(VpStop, 1)), VpKey, Me.grpReport.Tag, _
            IIf(VpKey = 1, New clsSizeComparer(), Nothing))
    End Sub

#Region "Recents management"
    ''' <summary>
    ''' Reads keys "1", "2", ... from the INI section named after the combo and adds each value
    ''' until the first empty one, so a gap in the numbering hides every later entry; values longer
    ''' than the 512-character buffer are truncated.
    ''' </summary>
    Private Sub ShowRecents(ByVal VpCbo As FlatComboBox)
        Dim VlKey As Int32 = 1
        Dim VlIni As New StringBuilder(512)

        Do
            GetPrivateProfileString(VpCbo.Name, VlKey.ToString, "", VlIni, VlIni.Capacity, Application.StartupPath & CgINIFile)
            If VlIni.ToString = "" Then Exit Do
            VpCbo.Items.Add(VlIni.ToString)
            VlKey += 1
        Loop
    End Sub

    Private Sub SaveRecents(ByVal VpCbo As FlatComboBox)
        Dim VlExist As Boolean = False
        Dim VlKey As Int32 = 1
        Dim VlIni As New StringBuilder(512)

        Do
            GetPrivateProfileString(VpCbo.Name, VlKey.ToString, "", VlIni, VlIni.Capacity, Application.StartupPath & CgINIFile)
            If VlIni.ToString = "" Then Exit Do

            ' The comparison ignores case and a match ends the search. With no match, VlKey ends on
            ' the first free number, e.g. keys 1-3 in use give 4.
            If VlIni.ToString.ToUpper = VpCbo.Text.ToUpper Then VlExist = True : Exit Do Else VlKey += 1
        Loop

        ' A new path is stored under the first free key the loop above reached.
        If VlExist = False Then WritePrivateProfileString(VpCbo.Name, VlKey.ToString, VpCbo.Text, Application.StartupPath & CgINIFile)
    End Sub

    Private Sub DeleteRecents(ByVal VpCbo As FlatComboBox)
        ' A Nothing key makes WritePrivateProfileString delete the whole section; the browse entry
        ' is put back at index 0, which the selection handler treats as "browse".
        WritePrivateProfileString(VpCbo.Name, Nothing, Nothing, Application.StartupPath & CgINIFile)
        VpCbo.Items.Clear()
        VpCbo.Items.Add("Sélectionner...")
    End Sub

#End Region

#Region "Process synchro"
    Private Sub LaunchSynchro(Optional ByVal VpR1 As Boolean = True, Optional ByVal VpR2 As Boolean = True, _
        Optional ByVal VpR3 As Boolean = True, Optional ByVal VpR4 As Boolean = True)
        ' Runs the four planned operations in a fixed order, each switched by its flag: copies
        ' from 1 to 2, copies from 2 to 1, deletes on 1, deletes on 2. BuildArrays is called
        ' without the report flag, so it builds plain path lists for CopyFiles and DeleteFiles.
        ' GoCompare then rescans both sides and writes a new snapshot, so states and tree match
        ' the disk again.
        Dim VlFiles12, VlFiles21 As New ArrayList
        Dim VlDelFiles1, VlDelFiles2 As New ArrayList

        Fige(True, True)
        StatusText("Construction des actions...")
        BuildArrays(VlFiles12, VlFiles21, VlDelFiles1, VmListe1)
        BuildArrays(VlFiles21, VlFiles12, VlDelFiles2, VmListe2)
        LOGWrite("* " & (VlFiles12.Count + VlFiles21.Count + _
                        VlDelFiles1.Count + VlDelFiles2.Count).ToString & " fichiers à traiter, pour un total de " & VmVolume & ".")
        txtLog.Text = LOGRead()

        If VpR1 Then
            StatusText("Copie des fichiers de 1 vers 2...")
            ' ToArray with String works because BuildArrays added path strings here.
            clsFile.CopyFiles(DirectCast(VlFiles12.ToArray(GetType(String)), String()), cboSource1.Text, cboSource2.Text)
        End If
        If VpR2 Then
            StatusText("Copie des fichiers de 2 vers 1...")
            clsFile.CopyFiles(DirectCast(VlFiles21.ToArray(GetType(String)), String()), cboSource2.Text, cboSource1.Text)
        End If
        If VpR3 Then
            StatusText("Supprime les fichiers sur 1...")
            clsFile.DeleteFiles(VlDelFiles1, cboSource1.Text)
        End If
        If VpR4 Then
            StatusText("Supprime les fichiers sur 2...")
            clsFile.DeleteFiles(VlDelFiles2, cboSource2.Text)
        End If

        GoCompare()

        grpRule.Visible = False
        grpReport.Visible = False
        ' Fige(False, False) leaves synchronisation locked; the calling handlers rebuild the
        ' report next.
        Fige(False, False)
    End Sub
#End Region

#Region "Sauvegarde différentielle"
    Private Sub LaunchDifferential(ByVal VpOutputDir As String, ByVal VpEmpreinte As String)
        ' Writes an uncompressed zip named after the snapshot into VpOutputDir, holding the 1-to-2
        ' copy list, which in this mode is built against the earlier snapshot. Each entry keeps
        ' its relative path and last write time, and a file that fails is reported with a warning
        ' while the loop goes on.
        Dim VlFiles12, VlFiles21 As New ArrayList
        Dim VlDelFiles1, VlDelFiles2 As New ArrayList

        StatusText("Construction des actions...")
        BuildArrays(VlFiles12, VlFiles21, VlDelFiles1, VmListe1)
        BuildArrays(VlFiles21, VlFiles12, VlDelFiles2, VmListe2)

        StatusText("Création de l'archive de sauvegarde différentielle...")
        GestBar(prgAvance, -1, True)
        Using ostream As FileStream = File.Create(Path.Combine(VpOutputDir, VpEmpreinte & ".zip"))
            Using zWriter As IWriter = WriterFactory.Open(ostream, SharpCompress.Common.ArchiveType.Zip, _
                                                          New WriterOptions(SharpCompress.Common.CompressionType.None))
                For Each VlStr As String In VlFiles12
                    Try
                        Using VlStream As New FileStream(cboSource1.Text & VlStr, FileMode.Open)
                            zWriter.Write(VlStr, VlStream, File.GetLastWriteTime(cboSource1.Text & VlStr))
                        End Using
                    Catch ex As Exception
                        ShowWarning(ex.Message)
                    End Try
                    ' Keeps the window responsive between files.
                    Application.DoEvents()
                Next
            End Using
        End Using

        prgAvance.Visible = False
        VgBar.ShowInTaskbar = False
    End Sub

    Public Sub SauvDiff(ByVal VpSilent As Boolean)
        ' This name formula must stay identical to the snapshot name GoCompare writes.
        Dim VlEmpreinte As String = New DirectoryInfo(cboSource1.Text).FullName.Replace(":", "").Replace("\", "").Replace("/", "")
        Dim VlFile As String = Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "SyncMX"), VlEmpreinte & ".xml")

        ' Without a snapshot there is nothing to compare against; silent mode skips the warning so
        ' a batch over all sources continues.
        If File.Exists(VlFile) Then
            If GoCompare(VlFile) Then
                ' Output goes to dlgBrowse.SelectedPath, which callers fill by showing the dialog
                ' first. The old snapshot is copied beside the archive, overwriting any earlier
                ' copy, and the snapshot in the documents folder is not rewritten in this mode.
                LaunchDifferential(dlgBrowse.SelectedPath, VlEmpreinte)
                File.Copy(VlFile, Path.Combine(dlgBrowse.SelectedPath, VlEmpreinte & ".xml"), True)
            End If
        ElseIf Not VpSilent Then
            ShowWarning("Aucun fichier d'empreinte trouvé...")
        End If
    End Sub
#End Region

#Region "Events"
    Public Sub MainFormFormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        ' Stores the current pair under CgRecent so MainFormLoad can restore it when LoadRecents
        ' is on.
        WritePrivateProfileString(CgRecent, cboSource1.Name, cboSource1.Text, Application.StartupPath & CgINIFile)
        WritePrivateProfileString(CgRecent, cboSource2.Name, cboSource2.Text, Application.StartupPath & CgINIFile)

        'Keep the size of the window
        If Options.VgSettings.RestoreSize Then
            Options.VgSettings.RestoredWidth = Me.Width
            Options.VgSettings.RestoredHeight = Me.Height
            Options.VgSettings.RestoredState = Me.WindowState
            Options.SaveSettings()
        End If
    End Sub

    Public Sub MainFormLoad(ByVal sender As Object, ByVal e As EventArgs)
        Dim VlDir As String
        Dim VlIni As New StringBuilder(512)

        ' When PreventMultipleInstance reports another instance, this one exits before loading
        ' anything.
        If PreventMultipleInstance(VmInteraction) Then
            Application.Exit()
            Return
        End If

        ShowRecents(cboSource1)
        ShowRecents(cboSource2)
        Options.LoadSettings()

        'Directory of the fingerprints
        VlDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "SyncMX")
        ' The snapshot folder under the user's documents is created here so GoCompare can write
        ' into it.
        If Not Directory.Exists(VlDir) Then
            Directory.CreateDirectory(VlDir)
        End If

        If Options.VgSettings.RestoreSize Then
            Me.Size = New System.Drawing.Size(Options.VgSettings.RestoredWidth, Options.VgSettings.RestoredHeight)
            Me.WindowState = Options.VgSettings.RestoredState
        End If

        chkMem.Checked = Options.VgSettings.SavePaths
        LOGWrite("SyncMX a démarré avec succès.")
        txtLog.Text = LOGRead()

        If Options.VgSettings.CheckForUpdate Then
            VgTimer.Start()
        End If

        ' A path given on the command line becomes source 1, and synchronisation stays locked
        ' until a compare succeeds.
        If Environment.GetCommandLineArgs().Length > 1 Then
            cboSource1.Text = Matching8Name(Environment.GetCommandLineArgs()(1))
            cboSource1.Focus()
            mnuSynchro.Enabled = False
            btSynchroP.Enabled = False
            btSynchroT.Enabled = False
        ElseIf Options.VgSettings.LoadRecents Then
            GetPrivateProfileString(CgRecent, cboSource1.Name, "", VlIni, VlIni.Capacity, Application.StartupPath & CgINIFile)
            cboSource1.Text = VlIni.ToString
            GetPrivateProfileString(CgRecent, cboSource2.Name, "", VlIni, VlIni.Capacity, Application.StartupPath & CgINIFile)
            cboSource2.Text = VlIni.ToString
        End If

        ' The Tags start equal to the texts, giving the selection handler a pair to compare
        ' against.
        cboSource1.Tag = cboSource1.Text
        cboSource2.Tag = cboSource2.Text
        VgBar = New Win7Taskbar.Windows7ProgressBar(Me)
    End Sub

    Public Sub MnuCompareClick(ByVal sender As Object, ByVal e As EventArgs)
        ' Tag False makes ManageChain do nothing after a synchronisation.
        mnuCompareChain.Tag = False
        InitCompare()
    End Sub

    Public Sub MnuCompareChainClick(ByVal sender As Object, ByVal e As EventArgs)
        mnuCompareChain.Tag = True
        InitCompare()
    End Sub

    Public Sub tvwDirectoryAfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs)
        ' Selections set from code arrive with Unknown, and those callers reload the list
        ' themselves, so only user selections reload it here.
        If e.Action = TreeViewAction.Unknown Then Return
        LoadLvw()
    End Sub

    Public Sub MnuExitActivate(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
        Application.Exit()
    End Sub

    Public Sub CboSourceSelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs)
        Dim VlEnabled As Boolean

        ' Index 0 is the browse entry. Picking a source-1 item selects the same index in source 2,
        ' pairing the two lists, and the exception raised when source 2 has fewer items is
        ' ignored.
        If sender.SelectedIndex = 0 Then
            SelectSource(DirectCast(sender, FlatComboBox))
        ElseIf sender.Name = cboSource1.Name Then
            Try
                cboSource2.SelectedIndex = cboSource1.SelectedIndex
            Catch ex As Exception
            End Try
        End If

        'Synchro only if the sources were compared
        If cboSource1.SelectedIndex = -1 Or cboSource2.SelectedIndex = -1 Then
            VlEnabled = False
        Else
            ' Synchronisation stays available only while both selected items equal the paths
            ' recorded by the last compare; the tree and grid lock along with it.
            VlEnabled = cboSource1.Items(cboSource1.SelectedIndex).ToString = cboSource1.Tag.ToString And _
                cboSource2.Items(cboSource2.SelectedIndex).ToString = cboSource2.Tag.ToString
        End If

        mnuSynchro.Enabled = VlEnabled
        btSynchroP.Enabled = VlEnabled
        btSynchroT.Enabled = VlEnabled
        tvwDirectory.Enabled = VlEnabled
        grdReport.Enabled = VlEnabled
    End Sub

    Public Sub CboSourceLeave(ByVal sender As Object, ByVal e As EventArgs)
        ' Adds a trailing backslash so root and relative paths join by concatenation; sender is
        ' used late-bound.
        If Not sender.Text.EndsWith("\") Then
            sender.Text = sender.Text + "\"
        End If
    End Sub

    Public Sub OptDoNothingCheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' If the box was ticked, unchecking it while its Tag is False makes
        ' ChkRulePermanentCheckedChanged remove the selected file's permanent rule. The handler
        ' also fires for the option being unchecked, which is why it acts only when Checked.
        chkRulePermanent.Checked = False
        If optDoNothing.Checked Then
            FileRule(clsFile.EgRule.DoNothing)
            ShowReport()
        End If
    End Sub

    Public Sub OptMostRecentCheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        chkRulePermanent.Checked = False
        If optMostRecent.Checked Then
            FileRule(clsFile.EgRule.Copy)
            ShowReport()
        End If
    End Sub

    Public Sub OptLessRecentCheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        chkRulePermanent.Checked = False
        If optLessRecent.Checked Then
            FileRule(clsFile.EgRule.KeepLessRecent)
            ShowReport()
        End If
    End Sub

    Public Sub OptDeleteCheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        chkRulePermanent.Checked = False
        If optDelete.Checked Then
            FileRule(clsFile.EgRule.Delete)
            ShowReport()
        End If
    End Sub

    Public Sub TvwDirectoryMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim VlNode As TreeNode = tvwDirectory.GetNodeAt(e.X, e.Y)

        ' A right-click first selects the node, since every tree menu action works on
        ' SelectedNode; the rule and folder-delete menus are off in duplicate mode.
        If e.Button = MouseButtons.Right AndAlso VlNode IsNot Nothing Then
            tvwDirectory.SelectedNode = VlNode
            mnuRules.Enabled = Not IsDoublonMode()
            mnuDeleteDir.Enabled = Not IsDoublonMode()
            cmnuTvw.Show(DirectCast(sender, Control), New Point(e.X, e.Y))
        End If
    End Sub

    Public Sub MnuGlobalRule(ByVal sender As Object, ByVal e As EventArgs)
        Dim VlRecurse As Boolean = (ShowQuestion("Voulez-vous appliquer la règle également sur tous les sous-répertoires ?") = DialogResult.Yes)

        ' Tag holds the EgRule assigned in the constructor.
        ApplyRule(sender.Tag, tvwDirectory.SelectedNode, VlRecurse)
        ShowReport()
    End Sub

    Public Sub MnuLocalRule(ByVal sender As Object, ByVal e As EventArgs)
        ApplyLocalRule(sender.Tag)
        ShowReport()
    End Sub

    Public Sub MnuSynchroTActivate(ByVal sender As Object, ByVal e As EventArgs)
        ' LaunchSynchro compares again, ShowReport rebuilds the grid from the new states, and
        ' ManageChain may start the next pair.
        LaunchSynchro()
        ShowReport()
        ManageChain()
    End Sub

    Public Sub MnuSynchroPActivate(ByVal sender As Object, ByVal e As EventArgs)
        ' A partial run: the four option flags choose which operations LaunchSynchro performs.
        LaunchSynchro(Options.VgSettings.Rule1, Options.VgSettings.Rule2, Options.VgSettings.Rule3, Options.VgSettings.Rule4)
        ShowReport()
        ManageChain()
    End Sub

    Public Sub MnuEqualTicksActivate(ByVal sender As Object, ByVal e As EventArgs)
        ForceDates()
    End Sub

    Public Sub MnuEqualTicksRClick(ByVal sender As Object, ByVal e As EventArgs)
        If ShowQuestion("Cette action imposera la date de modification de chaque fichier sur 1 égale à son correspondant sur 2, et ce également sur tous les sous-répertoires..." & vbCrLf & "Continuer ?") = DialogResult.Yes Then
            ForceDatesR()
        End If
    End Sub

    Public Sub MnuPermanentRuleClick(ByVal sender As Object, ByVal e As EventArgs)
        If ShowQuestion("Cette action imposera la règle '" + sender.Text + "' à chaque fichier, et ce également sur tous les sous-répertoires..." + vbCrLf + "Continuer ?") = DialogResult.Yes Then
            ' PermanentRuleR picks the rule from the menu's Name, not from its text.
            PermanentRuleR(sender.Name)
        End If
    End Sub

    Public Sub MnuForceNowActivate(ByVal sender As Object, ByVal e As EventArgs)
        ForceDates2()
    End Sub

    Public Sub MnuDeleteFilesActivate(ByVal sender As Object, ByVal e As EventArgs)
        If ShowQuestion("Êtes-vous sûr de vouloir supprimer les fichiers affichés sur les deux sources s'ils existent ?") = DialogResult.Yes Then
            DeleteSelection()
            ' In duplicate mode the grid shows groups, so the compare report is not rebuilt.
            If Not IsDoublonMode() Then ShowReport()
        End If
    End Sub

    Public Sub MnuDeleteDirActivate(ByVal sender As Object, ByVal e As EventArgs)
        If ShowQuestion("Êtes-vous sûr de vouloir supprimer ce répertoire sur les deux sources ?") = DialogResult.Yes Then
            ' Both sources are cleaned before the node is removed, because DeleteFolderIn reads
            ' the selected node on each call.
            DeleteFolderIn(VmListe1, cboSource1.Text)
            DeleteFolderIn(VmListe2, cboSource2.Text)
            tvwDirectory.SelectedNode.Remove()
            LoadLvw()
            ShowReport()
        End If
    End Sub

    Public Sub MnuDeleteRecentsActivate(ByVal sender As Object, ByVal e As EventArgs)
        DeleteRecents(cboSource1)
        DeleteRecents(cboSource2)
    End Sub

    Public Sub MnuExplore1Activate(ByVal sender As Object, ByVal e As EventArgs)
        ' The folder opened is the source root plus the selected node's relative path.
        VgShell.Explore(cboSource1.Text & GetPathFromNode(tvwDirectory.SelectedNode))
    End Sub

    Public Sub MnuExplore2Activate(ByVal sender As Object, ByVal e As EventArgs)
        VgShell.Explore(cboSource2.Text & GetPathFromNode(tvwDirectory.SelectedNode))
    End Sub

    Public Sub MnuExploreBothActivate(ByVal sender As Object, ByVal e As EventArgs)
        Dim VlPath As String = GetPathFromNode(tvwDirectory.SelectedNode)

        VgShell.Explore(cboSource1.Text & VlPath)
        VgShell.Explore(cboSource2.Text & VlPath)
    End Sub

    'Go to the directory of a file
    Public Sub LvwToRep(ByVal VpChemin As String, Optional ByVal VpFocusLvw As Boolean = False)
        ' Walks the tree from the root along the folder segments of a relative path and selects
        ' the node reached, while the last segment names the row to select. "a\b\f.txt" selects
        ' folder b and the row "f.txt"; a path without a backslash selects the root and looks for
        ' the whole text.
        Dim VlI As Int32
        Dim VlNode As TreeNode = tvwDirectory.Nodes(0)
        Dim VlPath() As String = VpChemin.Split("\"c)

        For VlI = 0 To VlPath.Length - 2
            VlNode = SearchNode(VlNode, VlPath(VlI))
        Next

        tvwDirectory.SelectedNode = VlNode
        If VpChemin.Contains("\") Then
            LoadLvw(VpChemin.Substring(VpChemin.LastIndexOf("\") + 1))
        Else
            LoadLvw(VpChemin)
        End If

        If VpFocusLvw Then
            lvwFiles.Focus()
        Else
            tvwDirectory.Focus()
        End If
    End Sub

    Public Sub CellDoubleClick(ByVal sender As Object, ByVal e As SourceGrid2.PositionEventArgs)
        ' The cell value is the relative path written by ReportSection.
        LvwToRep(e.Cell.GetValue(e.Position).ToString, True)
    End Sub

    Public Sub ToRep2(ByVal sender As Object, ByVal e As EventArgs)
        LvwToRep(sender.Tag.ToString)
    End Sub

    Public Sub KillDoublon(ByVal sender As Object, ByVal e As EventArgs)
        Dim VlFile As clsFile = DirectCast(sender.Tag, clsFile)
        Dim VlPath As String = VlFile.Path

        If ShowQuestion("Êtes-vous sûr de vouloir supprimer ce fichier ?") = DialogResult.Yes Then
            ' Tag 1 means the search ran on source 1, so the entry lives in VmListe1; a True
            ' result means the file sat in the shown folder, so the list is reloaded.
            If Me.FileDelete(VlFile.Root & VlPath, VlPath, IIf(tvwDirectory.Tag = 1, VmListe1, VmListe2)) Then
                LvwToRep(VlPath)
            End If
        End If
    End Sub

    Public Sub CellMouseUp2(ByVal sender As Object, ByVal e As SourceGrid2.PositionMouseEventArgs)
        ' Builds the menu for one duplicate group, with one item per member labelled with its path
        ' minus the file name and sub-items to show its folder or delete it. Clicking the item
        ' itself opens the group root plus that label, which is why the root is kept in
        ' cmnuGrd2.Tag.
        Dim VlCell As SourceGrid2.Cells.Real.Cell = DirectCast(grdReport.GetCell(e.Position), SourceGrid2.Cells.Real.Cell)
        Dim VlSubItem As ToolStripMenuItem
        Dim VlGroupe As ArrayList = VlCell.Tag.Groupe

        cmnuGrd2.Items.Clear()

        'One entry per doublon
        Dim VlItem As ToolStripMenuItem
        Dim VlFile As clsFile
        For Each VlFile In VlGroupe
            VlItem = DirectCast(cmnuGrd2.Items.Add(VlFile.Path.Replace(VlFile.Nom, ""), Nothing, AddressOf MnuDoublonClick), ToolStripMenuItem)
            VlSubItem = DirectCast(VlItem.DropDownItems.Add("Se positionner dans le répertoire associé", imgDivers.Images(0), AddressOf ToRep2), ToolStripMenuItem)
            VlSubItem.Tag = VlFile.Path
            VlSubItem = DirectCast(VlItem.DropDownItems.Add("Supprimer ce doublon", imgDivers.Images(1), AddressOf KillDoublon), ToolStripMenuItem)
            VlSubItem.Tag = VlFile
        Next

        cmnuGrd2.Tag = VlCell.Tag.Racine
        cmnuGrd2.Show(grdReport, New Point(e.MouseEventArgs.X, e.MouseEventArgs.Y))
    End Sub

    Public Sub CellMouseUp(ByVal sender As Object, ByVal e As SourceGrid2.PositionMouseEventArgs)
        If e.MouseEventArgs.Button = MouseButtons.Right Then
            ' The event args are kept in the menu's Tag; the go-to, delete and run handlers read
            ' the clicked cell from them.
            cmnuGrd.Tag = e
            ' Multi-delete is offered only when more than one row is selected.
            mnuCDelSel.Enabled = e.Grid.Selection.SelectedRows.Length > 1
            cmnuGrd.Show(grdReport, New Point(e.MouseEventArgs.X, e.MouseEventArgs.Y))
        End If
    End Sub

    Public Sub CellMouseClick(ByVal sender As Object, ByVal e As SourceGrid2.PositionEventArgs)
        Me.SortGrid(e.Position.Column)
        ' The direction flips so the next header click sorts the other way.
        grpReport.Tag = Not grpReport.Tag
    End Sub

    Public Sub MnuDoublonClick(ByVal sender As Object, ByVal e As EventArgs)
        VgShell.Explore(cmnuGrd2.Tag + sender.Text)
    End Sub

    Public Sub MnuUpdatesActivate(ByVal sender As Object, ByVal e As EventArgs)
        CheckForUpdates(True)
    End Sub

    Public Sub MnuDoublons1Activate(ByVal sender As Object, ByVal e As EventArgs)
        If cboSource1.Text.Trim = "" Then Return

        ' Fige(False, False) keeps synchronisation locked after a duplicate search, then the tree
        ' and grid are unlocked directly.
        Fige(True, True)
        CboSourceLeave(cboSource1, e)
        FindDoublons(cboSource1.Text, VmListe1, 1)
        Fige(False, False)
        tvwDirectory.Enabled = True
        grdReport.Enabled = True
    End Sub

    Public Sub MnuDoublons2Activate(ByVal sender As Object, ByVal e As EventArgs)
        If cboSource2.Text.Trim = "" Then Return

        Fige(True, True)
        CboSourceLeave(cboSource2, e)
        FindDoublons(cboSource2.Text, VmListe2, 2)
        Fige(False, False)
        tvwDirectory.Enabled = True
        grdReport.Enabled = True
    End Sub

    Public Sub MnuSauvDiffCurClick(ByVal sender As Object, ByVal e As EventArgs)
        If cboSource1.Text.Trim = "" Then Return

        ' The folder dialog chooses where SauvDiff writes the archive.
        If dlgBrowse.ShowDialog() <> DialogResult.Cancel Then
            Fige(True, True)
            CboSourceLeave(cboSource1, e)
            SauvDiff(False)
            Fige(False, False)
            StatusText()
            ShowInformation("Terminé !")
        End If
    End Sub

    Public Sub MnuSauvDiffAllClick(ByVal sender As Object, ByVal e As EventArgs)
        ' Fewer than two items means only the browse entry is present, so there is no source to
        ' back up.
        If cboSource1.Items.Count < 2 Then Return
        Dim VlDir As String

        If dlgBrowse.ShowDialog() <> DialogResult.Cancel Then
            Fige(True, True)

            ' Each stored folder becomes source 1 in turn and is backed up silently, and items
            ' that are not existing folders, such as the browse entry, are skipped. Setting
            ' SelectedItem from code raises no SelectionChangeCommitted, so source 2 is not moved.
            For Each VlDir In cboSource1.Items
                If Directory.Exists(VlDir) Then
                    cboSource1.SelectedItem = VlDir
                    CboSourceLeave(cboSource1, e)
                    Application.DoEvents()
                    SauvDiff(True)
                End If
            Next

            Fige(False, False)
            StatusText()
            ShowInformation("Terminé !")
        End If
    End Sub

    Public Sub LvwFilesSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        If lvwFiles.SelectedItems.Count > 0 Then
            Dim VlFile As clsFile = DirectCast(lvwFiles.SelectedItems(0).Tag, clsFile)

            Select Case VlFile.Rule
                Case clsFile.EgRule.DoNothing
                    optDoNothing.Checked = True
                Case clsFile.EgRule.Copy
                    optMostRecent.Checked = True
                Case clsFile.EgRule.KeepLessRecent
                    optLessRecent.Checked = True
                Case clsFile.EgRule.Delete
                    optDelete.Checked = True
            End Select

            'Don't save the permanent rule while showing it
            chkRulePermanent.Tag = True
            chkRulePermanent.Checked = VlFile.RulePermanent
            chkRulePermanent.Tag = False
        End If
    End Sub

    Public Sub MnuAboutActivate(ByVal sender As Object, ByVal e As EventArgs)
        Dim VlAbout As New About
        VlAbout.ShowDialog()
    End Sub

    'Freeze the controls during a process
    Public Sub Fige(ByVal VpDisabled As Boolean, Optional ByVal AndSynchro As Boolean = True)
        ' Locks (VpDisabled True) or unlocks the controls around a long task, with Cancel enabled
        ' only while locked; the compare commands, source combos and update menu follow VpDisabled
        ' alone, and both progress displays are hidden either way.
        mnuCompare.Enabled = Not VpDisabled
        mnuCompareChain.Enabled = Not VpDisabled
        btCompare.Enabled = Not VpDisabled
        btCompareChain.Enabled = Not VpDisabled
        btCancel.Enabled = VpDisabled
        ' AndSynchro False keeps sync, tree and report locked, as after a failed compare; a
        ' duplicate search unlocks the tree and report itself.
        mnuSynchro.Enabled = Not VpDisabled And AndSynchro
        btSynchroT.Enabled = Not VpDisabled And AndSynchro
        btSynchroP.Enabled = Not VpDisabled And AndSynchro
        tvwDirectory.Enabled = Not VpDisabled And AndSynchro
        grdReport.Enabled = Not VpDisabled And AndSynchro
        cboSource1.Enabled = Not VpDisabled
        cboSource2.Enabled = Not VpDisabled
        mnuUpdates.Enabled = Not VpDisabled
        prgAvance.Visible = False
        VgBar.ShowInTaskbar = False
    End Sub

    Public Sub BtRuleActivate(ByVal sender As Object, ByVal e As EventArgs)
        grpRule.Visible = True
        grpReport.Visible = False
        grpLog.Visible = False
    End Sub

    Public Sub BtReportActivate(ByVal sender As Object, ByVal e As EventArgs)
        grpReport.Visible = True
        grpRule.Visible = False
        grpLog.Visible = False
    End Sub

    Public Sub MnuHideShowInLvw(ByVal sender As Object, ByVal e As EventArgs)
        ' Toggles the clicked filter item and reloads the list under the new filter.
        sender.Checked = Not sender.Checked
        LoadLvw()
    End Sub

    Public Sub LvwFilesMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button = MouseButtons.Right Then
            mnuLRules.Enabled = Not IsDoublonMode()
            mnuForceNow.Enabled = Not IsDoublonMode()
            mnuEqualTicks.Enabled = Not IsDoublonMode()
            cmnuLvw.Show(DirectCast(sender, Control), New Point(e.X, e.Y))
        End If
    End Sub

    Public Sub HideShowInLvw(ByVal VpChecked As Boolean)
        mnuNewOn1.Checked = VpChecked
        mnuNewOn2.Checked = VpChecked
        mnuRecentOn1.Checked = VpChecked
        mnuRecentOn2.Checked = VpChecked
        mnuEquals.Checked = VpChecked
        LoadLvw()
    End Sub

    Public Sub MnuCheckAllActivate(ByVal sender As Object, ByVal e As EventArgs)
        HideShowInLvw(True)
    End Sub

    Public Sub MnuCheckNoneActivate(ByVal sender As Object, ByVal e As EventArgs)
        HideShowInLvw(False)
    End Sub

    Public Sub MnuOptionsActivate(ByVal sender As Object, ByVal e As EventArgs)
        Dim VlOptions As New Options
        VlOptions.ShowDialog()

        IntegrationShell(Options.VgSettings.ShellIntegration)
        LOGWrite("Nouvelles préférences sauvegardées.")
        txtLog.Text = LOGRead()
    End Sub

    Public Sub MnuTopicsActivate(ByVal sender As Object, ByVal e As EventArgs)
        Help.ShowHelp(Me, Application.StartupPath & CgCHMFile)
    End Sub

    Public Sub BtLogActivate(ByVal sender As Object, ByVal e As EventArgs)
        grpLog.Visible = True
        grpReport.Visible = False
        grpRule.Visible = False

        txtLog.Text = LOGRead()
        ' Putting the caret at the end scrolls the log to its newest lines.
        txtLog.SelectionStart = txtLog.Text.Length
        txtLog.ScrollToCaret()
    End Sub

    Public Sub MnuDeleteLogActivate(ByVal sender As Object, ByVal e As EventArgs)
        File.Delete(Application.StartupPath & CgLOGFile)
        txtLog.Text = ""
    End Sub

    Public Sub MainFormResize(ByVal sender As Object, ByVal e As EventArgs)
        ' Keeps the progress bar at a fixed offset from the window's bottom-right corner.
        prgAvance.Location = New Point(Me.Width - 159, Me.Height - 51)
        splitContainer1.SplitterDistance = 92
    End Sub

    Public Sub MnuToRepActivate(ByVal sender As Object, ByVal e As EventArgs)
        Dim VlArgs As SourceGrid2.PositionMouseEventArgs = DirectCast(cmnuGrd.Tag, SourceGrid2.PositionMouseEventArgs)
        LvwToRep(VlArgs.Cell.GetValue(VlArgs.Position).ToString)
    End Sub

    Public Sub MnuCDelSelActivate(ByVal sender As Object, ByVal e As EventArgs)
        Dim VlArgs As SourceGrid2.PositionMouseEventArgs = DirectCast(cmnuGrd.Tag, SourceGrid2.PositionMouseEventArgs)
        Dim VlCell As SourceGrid2.Cells.Real.Cell
        Dim VlPath1, VlPath2 As String
        Dim VlRows() As SourceGrid2.RowInfo = VlArgs.Grid.Selection.SelectedRows

        If ShowQuestion("Ces fichiers seront supprimés immédiatement sur les deux sources s'ils existent..." & vbCrLf & "Êtes-vous sûr de vouloir continuer ?") = DialogResult.Yes Then
            For VlI As Int32 = 0 To VlRows.Length - 1
                VlCell = DirectCast(VlRows(VlI).Cells(0), SourceGrid2.Cells.Real.Cell)
                VlPath1 = cboSource1.Text + VlCell.Value
                VlPath2 = cboSource2.Text + VlCell.Value

                ' Or, unlike OrElse, evaluates both calls, so the file is deleted on both sources
                ' even when the first call already returns True.
                If FileDelete(VlPath1, VlCell.Value, VmListe1) Or FileDelete(VlPath2, VlCell.Value, VmListe2) Then
                    LvwToRep(VlCell.Value)
                End If
            Next

            ShowReport()
        End If
    End Sub

    Public Sub MnuCDelActivate(ByVal sender As Object, ByVal e As EventArgs)
        Dim VlArgs As SourceGrid2.PositionMouseEventArgs = DirectCast(cmnuGrd.Tag, SourceGrid2.PositionMouseEventArgs)
        Dim VlPath As String = VlArgs.Cell.GetValue(VlArgs.Position).ToString
        Dim VlPath1 As String = cboSource1.Text & VlPath
        Dim VlPath2 As String = cboSource2.Text & VlPath

        If ShowQuestion("Ce fichier sera supprimé immédiatement sur les deux sources s'il existe..." & vbCrLf & "Êtes-vous sûr de vouloir continuer ?") = DialogResult.Yes Then
            ' Both sides are deleted here too, since Or evaluates both calls.
            If FileDelete(VlPath1, VlPath, VmListe1) Or FileDelete(VlPath2, VlPath, VmListe2) Then
                LvwToRep(VlPath)
            End If

            ShowReport()
        End If
    End Sub

    Public Sub MnuCDelAll12Activate(ByVal sender As Object, ByVal e As EventArgs)
        If ShowQuestion("Êtes-vous sûr de vouloir supprimer tous les fichiers à copier de 1 vers 2 ?") = DialogResult.Yes Then
            ManageDeleteAll(True)
        End If
    End Sub

    Public Sub MnuCDelAll21Activate(ByVal sender As Object, ByVal e As EventArgs)
        If ShowQuestion("Êtes-vous sûr de vouloir supprimer tous les fichiers à copier de 2 vers 1 ?") = DialogResult.Yes Then
            ManageDeleteAll(False)
        End If
    End Sub

    Public Sub ChkRulePermanentCheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Tag True means LvwFilesSelectedIndexChanged is only showing the stored flag, so nothing
        ' is saved.
        If chkRulePermanent.Tag Then Return

        If lvwFiles.SelectedItems.Count > 0 Then
            Dim VlFile As clsFile = DirectCast(lvwFiles.SelectedItems(0).Tag, clsFile)
            VlFile.RulePermanent = chkRulePermanent.Checked

            If chkRulePermanent.Checked Then
                ' Checking stores this file's current rule as permanent; unchecking removes the
                ' entry by relative path.
                AddToPermanentRules(VlFile)
            Else
                RemoveFromPermanentRules(VlFile.Path)
            End If
        End If
    End Sub

    Public Sub BtCancelClick(ByVal sender As Object, ByVal e As EventArgs)
        ' GoCompare polls this flag and returns False at its next check.
        VgCancel = True
    End Sub

    Public Sub MnuContextRunClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim VlArgs As SourceGrid2.PositionMouseEventArgs = DirectCast(cmnuGrd.Tag, SourceGrid2.PositionMouseEventArgs)
        Dim VlPath As String = VlArgs.Cell.GetValue(VlArgs.Position).ToString
        Dim VlPath1 As String = cboSource1.Text & VlPath
        Dim VlPath2 As String = cboSource2.Text & VlPath

        Try
            ' Each side that has the file opens it with its associated program; the warning covers
            ' a failure on either side.
            If File.Exists(VlPath1) Then Process.Start(VlPath1)
            If File.Exists(VlPath2) Then Process.Start(VlPath2)
        Catch ex As Exception
            ShowWarning("Aucun logiciel n'a été détecté pour exécuter ce fichier...")
        End Try
    End Sub
#End Region
End Class
