#Region "Imports"

Imports System.IO
Imports System.Text
Imports System.Net
Imports System.Windows.Forms
Imports Win7Taskbar
Imports Microsoft.Win32
Imports Shell32
Imports System.ComponentModel

#End Region

Public Class clsModule

#Region "Declarations"
    'Ressource URL/Fichier
    Public Const CgCodeLines As Integer = 4856

    ''' <summary>
    ''' File names here all begin with a backslash because every use appends them directly to
    ''' Application.StartupPath, so each one resolves to a file beside the executable.
    ''' </summary>
    Public Const CgINIFile As String = "\SyncMX.ini"
    Public Const CgRulesFile As String = "\SyncMX.cfg"
    Public Const CgLOGFile As String = "\SyncMX.log"
    Public Const CgCHMFile As String = "\SyncMX.chm"
    Public Const CgUpDFile As String = "\SyncMX.new"
    Public Const CgHSTFile As String = "\Historique.txt"
    Public Const CgUpdater As String = "\Updater.exe"
    ''' <summary>
    ''' The first address must serve a date as its first 19 ASCII bytes, which CheckForUpdates
    ''' parses. The second is saved as CgUpDFile and the third as CgHSTFile. The fourth is a folder
    ''' prefix to which CheckIntegrity appends a required file name with its leading backslash
    ''' removed.
    ''' </summary>
    Public Const CgURL1 As String = "http://updates.example/upload/SyncMX/Updates/TimeStamp.txt"
    Public Const CgURL2 As String = "http://updates.example/upload/SyncMX/Updates/SyncMX.new"
    Public Const CgURL3 As String = "http://updates.example/upload/SyncMX/Updates/Historique.txt"
    Public Const CgURL4 As String = "http://updates.example/upload/SyncMX/Lib/"

    'Registry
    Public Const CgShellRegKey As String = "SyncMXShell"
    ''' <summary>
    ''' Stored as the default value of the shell verb key that IntegrationShell creates under
    ''' Folder\shell.
    ''' </summary>
    Public Const CgShellText As String = "Synchroniser avec SyncMX"

    'Consts
    Public Const CgRecent As String = "Recents"
    ''' <summary>
    ''' Text of the tree's top node: GetPathFromNode stops climbing when it reaches a node with this
    ''' text, and leaves that node out of the path.
    ''' </summary>
    Public Const CgRacine As String = "Racine"
    Public Const CgSeuilSimil As Double = 0.5
    ''' <summary>
    ''' Used by CheckSources on the smaller-to-larger file count ratio. For example, 5 files against
    ''' 100 gives 0.05, which is below 0.1 and triggers a confirmation; a ratio of exactly 0.1 does
    ''' not.
    ''' </summary>
    Public Const CgSeuilRatio As Single = 0.1

    ''' <summary>
    ''' Message number that PreventMultipleInstance posts to the already running window, along with
    ''' the first command-line argument.
    ''' </summary>
    Public Const CgInteraction As Long = 1024

    ''' <summary>
    ''' CheckIntegrity walks this list in order, and every entry must exist in the startup folder.
    ''' CgINIFile, CgUpdater and CgCHMFile are included so that they are fetched like the DLLs.
    ''' </summary>
    Public Shared CgRequiredFiles() As String = {"\Win7Taskbar.dll", "\SandBar.dll", "\SourceGrid2.dll", "\SourceLibrary.dll", "\Interop.Shell32.dll", "\SharpCompress.dll", CgINIFile, CgUpdater, CgCHMFile}
    ''' <summary>
    ''' Only used by CheckSources to open a source folder in Explorer.
    ''' </summary>
    Public Shared VgShell As New Shell32.ShellClass

    'Updates
    Public Shared VgRemoteDate As Date
    ''' <summary>
    ''' Set elsewhere; RecurSearch and CountDirectories test it on each call, so setting it unwinds
    ''' a running scan without raising an error.
    ''' </summary>
    Public Shared VgCancel As Boolean 'On arrete tout ?
#End Region

#Region "Handles"
    ''' <summary>
    ''' Made visible only while an update balloon is offered, and hidden again when the balloon is
    ''' clicked or closed.
    ''' </summary>
    Public Shared WithEvents VgTray As NotifyIcon
    ''' <summary>
    ''' Each Tick runs a single update check and then stops the timer, so every Start yields at most
    ''' one check.
    ''' </summary>
    Public Shared WithEvents VgTimer As Timer
    ''' <summary>
    ''' One shared client serves every download. A WebClient runs one operation at a time, so
    ''' DownloadUpdate waits on IsBusy, and the UserState argument tells ClientDownloadFileCompleted
    ''' which file has finished.
    ''' </summary>
    Public Shared WithEvents VgClient As New WebClient
#End Region

#Region "APIs"
    ''' <summary>
    ''' ANSI profile API: it copies the value, or lpDefault, into lpReturnedString, whose capacity
    ''' should match nSize.
    ''' </summary>
    Public Declare Function GetPrivateProfileString Lib "kernel32" _
                            Alias "GetPrivateProfileStringA" _
                           (<MarshalAs(UnmanagedType.LPStr)> ByVal lpApplicationName As String, _
                            <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, _
                            <MarshalAs(UnmanagedType.LPStr)> ByVal lpDefault As String, _
                            ByVal lpReturnedString As StringBuilder, _
                            ByVal nSize As Integer, _
                            <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer

    Public Declare Function WritePrivateProfileString Lib "kernel32" _
                            Alias "WritePrivateProfileStringA" _
                           (<MarshalAs(UnmanagedType.LPStr)> ByVal lpApplicationName As String, _
                            <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, _
                            <MarshalAs(UnmanagedType.LPStr)> ByVal lpString As String, _
                            <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Restores the window if it is minimized; it is paired with SetForegroundWindow to bring an
    ''' existing instance forward.
    ''' </summary>
    Public Declare Function OpenIcon Lib "user32" (ByVal hwnd As IntPtr) As Integer
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Integer
#End Region

#Region "Methods"

    'Récursivité pour alimenter l'ArrayList
    Public Shared Sub RecurSearch(ByVal VpCurDir As DirectoryInfo, ByVal VpRoot As String, ByRef VpListe As ArrayList, ByVal VpIgnoreSymlink As Boolean, ByVal VpBar As ProgressBar)
        ' Recursively adds a clsFile for every file under VpCurDir to VpListe and advances VpBar
        ' once per subdirectory entered, which is the same count that CountDirectories produced.
        Dim VlFile As System.IO.FileInfo
        Dim VlDir As DirectoryInfo
        ' Pumps pending UI messages so the form stays responsive during long scans and a cancel
        ' request can set VgCancel.
        Application.DoEvents()
        'Encore des conditions d'arret : Répertoire invalide, lien symbolique ignoré ou annulation
        If Not VpCurDir.Exists Or VpCurDir.Attributes And FileAttributes.ReparsePoint And VpIgnoreSymlink Or VgCancel Then Exit Sub

        'Lister les fichiers contenus dans VpCurDir et créer les clsFile
        For Each VlFile In VpCurDir.GetFiles
            ' A failure while building one clsFile only shows a warning; the scan carries on with
            ' the next file.
            Try 'Au cas-ou un fichier soit illisible...
                ' VpRoot is passed unchanged through every level of the recursion, so each clsFile
                ' is built relative to the same starting folder.
                VpListe.Add(New clsFile(VlFile, VpRoot))
            Catch
                ShowWarning("Erreur de lecture sur le fichier" & vbCrLf & VlFile.FullName)
                'Pas la peine d'encapsuler l'existence par un Try, un Getfiles rate si l'arbo disparait
            End Try
        Next

        'Lister les sous-répertoires et recommencer
        For Each VlDir In VpCurDir.GetDirectories
            ' Directories carrying the System attribute are skipped. CountDirectories applies the
            ' same test, so the bar's maximum matches the number of increments.
            If Not (VlDir.Attributes And FileAttributes.System) = FileAttributes.System Then
                RecurSearch(VlDir, VpRoot, VpListe, VpIgnoreSymlink, VpBar)
                ' The increment happens after the whole subtree has been scanned, and the root
                ' folder itself never increments.
                GestBar(VpBar)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shared accumulator for CountDirectories. Only the root call resets it, so nested calls add
    ''' to one running total.
    ''' </summary>
    Private Shared nbDirs As Integer 'Private pour certains trucs !

    'Calcul du nombre de répertoires pour la future barre de progression
    Public Shared Function CountDirectories(ByVal VpCurDir As DirectoryInfo, Optional ByVal VpIsRoot As Boolean = True) As Integer
        ' Counts every non-system descendant folder, not including the root. For example, a root
        ' holding A, with B inside A, plus a sibling C, yields 3.
        Dim VlDir As DirectoryInfo
        Application.DoEvents()
        ' When progress display is off or the scan is cancelled, the function returns 0 and skips
        ' the whole walk.
        If Not Options.VgSettings.Progression Or VgCancel Then Exit Function
        If VpIsRoot Then nbDirs = 0

        If Not VpCurDir.Exists Then Exit Function

        'Recussivité sur les répertoires
        For Each VlDir In VpCurDir.GetDirectories
            If Not (VlDir.Attributes And FileAttributes.System) = FileAttributes.System Then
                CountDirectories(VlDir, False)
                ' Counted after its own subtree, so each folder adds exactly one, whatever its
                ' depth.
                nbDirs += 1
            End If
        Next

        ' Nested calls also return nbDirs, but only the root call's return value is used.
        Return (nbDirs)
    End Function

    'Gestion de la barre de progression principale
    Public Shared Sub GestBar(ByVal VpBar As ProgressBar, Optional ByVal VpMax As Integer = -1, Optional ByVal VpMarquee As Boolean = False)
        ' Does nothing when progress display is disabled, so callers may call it unconditionally.
        If Not Options.VgSettings.Progression Then Exit Sub
        ' Passing VpMax resets both the given bar and the main form's taskbar bar to 0 of VpMax,
        ' in block style.
        If VpMax <> -1 Then 'On re-paramètre tout
            VpBar.Maximum = VpMax
            MainForm.VgMe.VgBar.Maximum = VpMax
            VpBar.Value = 0
            MainForm.VgMe.VgBar.Value = 0
            VpBar.Style = ProgressBarStyle.Blocks
            MainForm.VgMe.VgBar.Style = ProgressBarStyle.Blocks
            VpBar.Visible = True
            MainForm.VgMe.VgBar.ShowInTaskbar = True
        ElseIf VpMarquee Then 'L'état marquee est appelé par la synchro
            VpBar.Style = ProgressBarStyle.Marquee
            MainForm.VgMe.VgBar.Style = ProgressBarStyle.Marquee
            VpBar.Visible = True
            MainForm.VgMe.VgBar.ShowInTaskbar = True
        Else 'Si rien n'est précisé, on incrémente
            ' The first plain increment after a marquee phase turns both bars back into blocks
            ' before stepping them.
            If VpBar.Style = ProgressBarStyle.Marquee Then
                VpBar.Style = ProgressBarStyle.Blocks
                MainForm.VgMe.VgBar.Style = ProgressBarStyle.Blocks
            End If
            VpBar.Increment(1)
            MainForm.VgMe.VgBar.Increment(1)
        End If
    End Sub

    Public Shared Sub SetTip(ByVal VpControl As Control, ByVal VpText As String)
        ' A new ToolTip component is created on each call.
        Dim VlTip As New System.Windows.Forms.ToolTip
        VlTip.SetToolTip(VpControl, VpText)
    End Sub

    ''' <summary>
    ''' Builds the path by prepending each node's text followed by a backslash while climbing toward
    ''' the CgRacine node. For example, Img under Docs under Racine gives "Docs\Img\", and the root
    ''' node itself gives "".
    ''' </summary>
    Public Shared Function GetPathFromNode(ByVal VpNode As TreeNode) As String
        GetPathFromNode = ""
        While VpNode.Text <> CgRacine
            GetPathFromNode = VpNode.Text & "\" & GetPathFromNode
            VpNode = VpNode.Parent
        End While
    End Function

    ''' <summary>
    ''' Returns True when VpSearchNode is VpNode itself or any of its ancestors; a node therefore
    ''' counts as its own descendant.
    ''' </summary>
    Public Shared Function IsDescendent(ByVal VpNode As TreeNode, ByVal VpSearchNode As TreeNode) As Boolean
        Do
            If VpNode Is VpSearchNode Then Return True
            VpNode = VpNode.Parent
        Loop While VpNode IsNot Nothing
        Return False
    End Function

    ''' <summary>
    ''' Turns a stored setting string back into a typed value. Keywords are tested first, then
    ''' numbers become Integer, and anything else comes back as the original string.
    ''' </summary>
    Public Shared Function Matching(ByVal VpStr As String) As Object
        If VpStr = "True" Then Return True
        If VpStr = "False" Then Return False

        If VpStr = "Normal" Then Return FormWindowState.Normal
        If VpStr = "Maximized" Then Return FormWindowState.Maximized
        If VpStr = "Minimized" Then Return FormWindowState.Minimized

        If VpStr = "DateModification" Then Return Options.eCritere.DateModification
        If VpStr = "TailleFichier" Then Return Options.eCritere.TailleFichier

        If IsNumeric(VpStr) Then
            Return CInt(VpStr)
        Else
            Return VpStr
        End If
    End Function

    ''' <summary>
    ''' Paths containing "~" are passed through DirectoryInfo to get a full path; any other path
    ''' only has its double quotes removed.
    ''' </summary>
    Public Shared Function Matching8Name(ByVal VpPath As String) As String
        If VpPath.IndexOf("~") >= 0 Then
            Dim VlDirInfo As New DirectoryInfo(VpPath)
            Return (VlDirInfo.FullName)
        Else
            Return (VpPath.Replace("""", ""))
        End If
    End Function

    Public Shared Sub LOGWrite(ByVal VpStr As String)
        ' Append mode: the log is created if it is absent, and each entry is one line stamped with
        ' the current date and time followed by four spaces.
        Dim VlWrt As New StreamWriter(Application.StartupPath & clsModule.CgLOGFile, True)
        VlWrt.Write(CStr(Now) & "    " & VpStr & vbCrLf)
        VlWrt.Close()
    End Sub

    ''' <summary>
    ''' Returns "" when no log file exists yet, so callers never see Nothing.
    ''' </summary>
    Public Shared Function LOGRead() As String
        Dim VlRdr As StreamReader
        LOGRead = ""
        If File.Exists(Application.StartupPath & clsModule.CgLOGFile) Then
            VlRdr = New StreamReader(Application.StartupPath & clsModule.CgLOGFile)
            LOGRead = VlRdr.ReadToEnd()
            VlRdr.Close()
        End If
    End Function

    ''' <summary>
    ''' Adds or removes the Explorer context-menu verb on folders, depending on VpIntegrate.
    ''' </summary>
    Public Shared Sub IntegrationShell(ByVal VpIntegrate As Boolean)
        Dim VlRegistryKey As RegistryKey
        Dim VlExist As Boolean

        'Fermer & ouvrir manuellement les clés pour éviter les accroches sur un programme utilisé
        VlRegistryKey = Microsoft.Win32.Registry.ClassesRoot
        ' The shell key is opened writable, because both creating and deleting the verb subkey
        ' need write access.
        VlRegistryKey = VlRegistryKey.OpenSubKey("Folder").OpenSubKey("shell", True)
        ' The existence check makes both branches idempotent: integrating twice or removing twice
        ' changes nothing.
        VlExist = Not (VlRegistryKey.OpenSubKey(CgShellRegKey) Is Nothing)

        If VpIntegrate And Not VlExist Then                'On doit integrer et ce n'est pas le cas
            VlRegistryKey = VlRegistryKey.CreateSubKey(CgShellRegKey)
            VlRegistryKey.SetValue("", CgShellText)
            VlRegistryKey = VlRegistryKey.CreateSubKey("command")
            ' Explorer replaces the quoted %1 with the clicked folder's path, which reaches the
            ' program as its first argument.
            VlRegistryKey.SetValue("", Application.ExecutablePath & " ""%1""")

        ElseIf VlExist And Not VpIntegrate Then
            VlRegistryKey.DeleteSubKeyTree(CgShellRegKey)
        End If
    End Sub

    'Détecte si une instance est déjà en cours d'execution
    Public Shared Function PreventMultipleInstance(ByVal VpInteraction As clsInteraction) As Boolean
        ' Returns True after handing control to another running instance of the same process name,
        ' so the caller can stop. It returns False when this is the only instance.
        Dim VlMe As Process
        Dim MyHandle As Long
        ' Only the first other process found is activated, because the loop returns right after
        ' it.
        For Each VlMe In Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)
            If VlMe.Id <> Process.GetCurrentProcess.Id Then
                MyHandle = VlMe.MainWindowHandle.ToInt32
                OpenIcon(MyHandle)
                SetForegroundWindow(MyHandle)
                ' Argument 0 is the executable itself, so a length above 1 means a path was given,
                ' for example by the shell verb.
                If Environment.GetCommandLineArgs.Length > 1 Then
                    VpInteraction.PostMsg(MyHandle, CgInteraction, 0, Environment.GetCommandLineArgs()(1))
                End If

                Return True
            End If
        Next
        Return False
    End Function

    'Vérification de nouvelles mises à jour
    Public Shared Sub CheckForUpdates(Optional ByVal VpExplicit As Boolean = False)
        Dim VlReq As HttpWebRequest
        Dim VlStream As Stream
        ' Holds 19 bytes, indices 0 to 18, matching the length of the date read from the server.
        Dim VlBytes(18) As Byte
        Dim VlStr As String
        ' The current status text is saved and then restored at the end, whatever the outcome.
        VlStr = MainForm.VgMe.StatusTextGet
        MainForm.VgMe.StatusText("Vérification des mises à jour...")
        ' The history download is only started asynchronously here; it may still be running while
        ' the timestamp below is read.
        DownloadUpdate(New Uri(CgURL3), CgHSTFile)

        Try 'Try OBLIGATOIRE sur le Create
            VlReq = WebRequest.Create(CgURL1)
            VlStream = VlReq.GetResponse().GetResponseStream()
            VlStream.Read(VlBytes, 0, 19)
            VlStream.Close()
            ' CDate parses using the current culture; a text that does not parse falls into the
            ' Catch like a network failure.
            VgRemoteDate = CDate(New ASCIIEncoding().GetString(VlBytes))
            ' The update is offered when the server date is later than the UTC write time of the
            ' running executable.
            If File.GetLastWriteTimeUtc(Application.ExecutablePath) < VgRemoteDate Then
                VgTray.Visible = True
                VgTray.ShowBalloonTip(10, "SyncMX", "Une mise à jour de l'application est disponible..." & vbCrLf & "Cliquer ici pour la télécharger, quitter SyncMX et l'installer.", ToolTipIcon.Info)
            Else
                If VpExplicit Then ShowInformation("Vous disposez déjà de la dernière version de SyncMX !")
            End If

        Catch
            ' Any failure stops the timer, so no further automatic checks occur; the user is told
            ' only when the check was explicit.
            VgTimer.Stop()
            If VpExplicit Then ShowWarning("La connexion au serveur a échoué..." & vbCrLf & "Vérifier la connectivité à Internet et les paramètres du pare-feu.")
        End Try
        MainForm.VgMe.StatusText(VlStr)
    End Sub

    Public Shared Sub NotifyIconBalloonTipClosed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VgTray.BalloonTipClosed
        VgTray.Visible = False
    End Sub

    ''' <summary>
    ''' Clicking the balloon starts the package download; ClientDownloadFileCompleted then launches
    ''' the updater.
    ''' </summary>
    Public Shared Sub NotifyIconBalloonTipClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VgTray.BalloonTipClicked
        VgTray.Visible = False
        VgTimer.Stop()

        DownloadUpdate(New Uri(CgURL2), CgUpDFile)
    End Sub

    ''' <summary>
    ''' Stopping after the check makes the timer a one-shot delayed check.
    ''' </summary>
    Public Shared Sub TimerTick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VgTimer.Tick
        CheckForUpdates()
        VgTimer.Stop()
    End Sub

    ''' <summary>
    ''' For each missing required file, one synchronous download is tried. For example,
    ''' "\SandBar.dll" is fetched from the library prefix followed by "SandBar.dll". The method
    ''' returns False at the first file still absent and True when all are present.
    ''' </summary>
    Public Shared Function CheckIntegrity() As Boolean
        For Each VlRequire As String In CgRequiredFiles
            If Not File.Exists(Application.StartupPath & VlRequire) Then
                DownloadNow(New Uri(CgURL4 & VlRequire.Replace("\", "")), VlRequire)
                If Not File.Exists(Application.StartupPath & VlRequire) Then
                    LOGWrite("SyncMX n'a pas pu démarrer correctement (impossible de trouver " & VlRequire & ").")
                    ShowWarning("Des fichiers nécessaires à l'exécution sont manquants..." & vbCrLf & "Consultez le fichier journal pour plus de détails.")
                    Return False
                Else
                    LOGWrite("SyncMX a dû télécharger une dépendance : " & VlRequire)
                End If
            End If
        Next
        Return True
    End Function

    Public Shared Sub DownloadNow(ByVal VpURI As Uri, ByVal VpOutput As String)
        'Clients UNIQUES => Hérité de Web,
        'et donc forcément incapable d'écrire simultanément dans le fichier cible
        Try
            ' Errors are swallowed, so success is judged only by the caller testing File.Exists
            ' afterwards.
            VgClient.DownloadFile(VpURI, Application.StartupPath & VpOutput)
        Catch
            'Gestion d'erreurs prévue en amont !
        End Try
    End Sub

    Public Shared Sub DownloadUpdate(ByVal VpURI As Uri, ByVal VpOutput As String)
        'Clients UNIQUES => Hérité de Web,
        'et donc forcément incapable d'écrire simultanément dans le fichier cible
        'Le client ne mène qu'un téléchargement à la fois : attendre la fin du précédent (l'historique)
        While VgClient.IsBusy
            ' Message pumping lets the previous download finish and raise its events, which is
            ' what clears IsBusy.
            Application.DoEvents()
        End While
        MainForm.VgMe.StatusText("Téléchargement en cours")
        Try
            'Le nom du fichier suit le téléchargement jusqu'à ClientDownloadFileCompleted
            VgClient.DownloadFileAsync(VpURI, Application.StartupPath & VpOutput, VpOutput)
        Catch
            'Gestion d'erreurs prévue en amont !
        End Try
    End Sub

    ''' <summary>
    ''' Maps the download percentage onto both bars, with a maximum of 100, unless the main form
    ''' reports being busy.
    ''' </summary>
    Public Shared Sub ClientDownloadProgressChanged(ByVal sender As System.Object, ByVal e As System.Net.DownloadProgressChangedEventArgs) Handles VgClient.DownloadProgressChanged
        If Not MainForm.VgMe.IsBusy Then
            MainForm.VgMe.prgAvance.Maximum = 100
            MainForm.VgMe.VgBar.Maximum = 100
            MainForm.VgMe.prgAvance.Value = e.ProgressPercentage
            MainForm.VgMe.VgBar.Value = e.ProgressPercentage
            MainForm.VgMe.prgAvance.Visible = True
            MainForm.VgMe.VgBar.ShowInTaskbar = True
        End If
    End Sub

    Public Shared Sub ClientDownloadFileCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles VgClient.DownloadFileCompleted
        Dim VlProcessInfo As ProcessStartInfo

        ' Runs for every download, history included, so the bars are hidden even when nothing
        ' follows.
        MainForm.VgMe.prgAvance.Visible = False
        MainForm.VgMe.VgBar.ShowInTaskbar = False
        If e.Error IsNot Nothing Or e.Cancelled Then
            MainForm.VgMe.StatusText("Téléchargement échoué")
            Return
        End If
        MainForm.VgMe.StatusText("Téléchargement terminé")

        'Seul SyncMX.new lance l'updater : l'historique passe par le même client
        If e.UserState = CgUpDFile And File.Exists(Application.StartupPath & CgUpDFile) Then
            'Date de modification : Contrôle
            File.SetLastWriteTimeUtc(Application.StartupPath & CgUpDFile, VgRemoteDate)
            'Attente libération fichier
            While MainForm.VgMe.IsBusy
                ' The updater is launched only once the main form is no longer busy.
                Application.DoEvents()
            End While
            'Lancer l'updater
            VlProcessInfo = New ProcessStartInfo(Application.StartupPath & CgUpdater)
            ' The updater is launched without waiting for it to finish.
            Process.Start(VlProcessInfo)
        End If
    End Sub

    ''' <summary>
    ''' Returns the upper-cased Nom of each clsFile, in list order, or Nothing rather than an empty
    ''' array when the list is empty.
    ''' </summary>
    Public Shared Function GetListeString(ByVal VpListe As ArrayList) As String()
        Dim VlListe() As String
        If VpListe.Count > 0 Then
            ' Starts with one slot; each item fills the last slot and then grows the array by one,
            ' and the final ReDim drops the spare slot. For example, three items grow it to four
            ' slots, then it is trimmed back to indices 0 to 2.
            VlListe = New String(0) {}
            For Each VlFile As clsFile In VpListe
                VlListe(UBound(VlListe)) = VlFile.Nom.ToUpper
                ReDim Preserve VlListe(UBound(VlListe) + 1)
            Next
            ReDim Preserve VlListe(UBound(VlListe) - 1)
            Return VlListe
        Else
            Return Nothing
        End If
    End Function

    Public Shared Function CheckSources(ByVal VpOwner As MainForm, ByVal Vp1 As Integer, ByVal Vp2 As Integer) As Boolean
        Dim VlMsg As String = ""
        ' After the checks, VlS1 names the source with more files and VlS2 the one with fewer, or
        ' in the zero case the empty one.
        Dim VlS1 As String = "1", VlS2 As String = "2", VlProblem As Boolean = False
        Dim VlRatio As Single

        'Calcul du ratio
        If Vp1 = 0 Or Vp2 = 0 Then
            'Problème ?
            If Vp1 = 0 Then
                ' When both counts are zero, this branch reports source 1 as empty.
                VlS2 = "1"
                VlS1 = "2"
            End If
            VlMsg = "Aucun fichier n'a été détecté sur la source " & VlS2 & " :"
            VlProblem = True
        Else
            ' Example: Vp1 = 20 and Vp2 = 400 give 20, which is inverted to 0.05 with the labels
            ' swapped. Since 0.05 is below 0.1, the message says source 2 has many more files than
            ' source 1.
            VlRatio = Vp2 / Vp1
            If VlRatio > 1 Then
                VlS1 = "2"
                VlS2 = "1"
                VlRatio = 1 / VlRatio
            End If
            If VlRatio < CgSeuilRatio Then
                VlMsg = "Un nombre beaucoup plus important de fichiers a été détecté sur la source " & VlS1 & " que sur la source " & VlS2 & " :"
                VlProblem = True
            End If
        End If

        'Si le ratio poserait des problèmes, on demande confirmation
        If VlProblem Then
            ' Yes lets the synchronization continue whatever the ratio.
            If ShowQuestion(VlMsg & vbCrLf & _
                "- s'il s'agit de votre première synchronisation, il est recommandé d'effectuer la première copie de manière classique depuis l'Explorateur Windows" & vbCrLf & _
                "- sinon, vérifier que le répertoire cible existe et est bien le bon" & vbCrLf & "Poursuivre tout de même sous SyncMX ?") = DialogResult.Yes Then
                Return True
            Else
                ' Offers to open source VlS1 in Explorer. Declining this too also yields False,
                ' because the function then ends without a Return and a Boolean defaults to False.
                If ShowQuestion("Voulez-vous ouvrir la source " & VlS1 & " dans l'Explorateur Windows ?") = DialogResult.Yes Then
                    If VlS1 = "1" Then
                        VgShell.Explore(VpOwner.cboSource1.Text.Trim)
                    Else
                        VgShell.Explore(VpOwner.cboSource2.Text.Trim)
                    End If
                    Return False
                End If
            End If
        Else
            Return True
        End If
    End Function

    Public Shared Sub AddToPermanentRules(ByVal VpFile As clsFile)
        Dim VlWriter As New StreamWriter(Application.StartupPath & CgRulesFile, True)
        ' File rules are appended as "path:RuleName", which GetProperRule reads as two
        ' colon-separated fields.
        VlWriter.WriteLine(VpFile.Path & ":" & VpFile.Rule.ToString)
        VlWriter.Flush()
        VlWriter.Close()
    End Sub

    Public Shared Sub AddToPermanentRulesDir(ByVal VpPath As String, ByVal VpRule As clsFile.EgRule)
        Dim VlWriter As New StreamWriter(Application.StartupPath & CgRulesFile, True)
        ' Directory rules have three fields: the "<DIR>" marker, the path and the rule name.
        VlWriter.WriteLine("<DIR>:" & VpPath & ":" & VpRule.ToString)
        VlWriter.Flush()
        VlWriter.Close()
    End Sub

    ''' <summary>
    ''' Rewrites the rules file through a temporary file, keeping only lines whose text before the
    ''' first colon differs, case-sensitively, from VpFile. Lines without a colon are dropped.
    ''' </summary>
    Public Shared Sub RemoveFromPermanentRules(ByVal VpFile As String)
        Dim VlReader As StreamReader
        Dim VlWriter As StreamWriter
        If Not File.Exists(Application.StartupPath & CgRulesFile) Then Exit Sub
        VlReader = New StreamReader(Application.StartupPath & CgRulesFile)
        VlWriter = New StreamWriter(Application.StartupPath & "\cfg.tmp")
        While Not VlReader.EndOfStream
            Dim VlStr As String = VlReader.ReadLine
            If VlStr.Contains(":") Then
                If VlStr.Substring(0, VlStr.IndexOf(":")) <> VpFile Then
                    VlWriter.WriteLine(VlStr)
                End If
            End If
        End While
        VlWriter.Flush()
        VlWriter.Close()
        VlReader.Close()
        ' The original file is deleted first, because File.Move cannot overwrite an existing file.
        File.Delete(Application.StartupPath & CgRulesFile)
        File.Move(Application.StartupPath & "\cfg.tmp", Application.StartupPath & CgRulesFile)
    End Sub

    ''' <summary>
    ''' Returns the rule from the first matching line in file order, or Unknown when there is no
    ''' file or no match.
    ''' </summary>
    Public Shared Function GetProperRule(ByVal VpFile As String) As clsFile.EgRule
        Dim VlRdr As StreamReader
        Dim VlLine() As String
        Dim VlRule As String
        Dim VlCasse As StringComparison

        ' The Casse setting selects between case-sensitive and case-insensitive matching of both
        ' file and directory paths.
        VlCasse = IIf(Options.VgSettings.Casse, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)

        If Not File.Exists(Application.StartupPath & CgRulesFile) Then Return clsFile.EgRule.Unknown
        VlRdr = New StreamReader(Application.StartupPath & CgRulesFile)
        While Not VlRdr.EndOfStream
            Dim VlStr As String = VlRdr.ReadLine
            If VlStr.Contains(":") Then
                VlLine = VlStr.Split(":"c)
                If VlLine.Length = 2 AndAlso String.Equals(VlLine(0), VpFile, VlCasse) Then
                    'Règle sur un fichier
                ElseIf VlLine.Length = 3 AndAlso VpFile.StartsWith(VlLine(1), VlCasse) Then
                    'Règle sur un répertoire
                Else
                    ' Lines that are neither an exact two-field file match nor a three-field
                    ' directory prefix match are skipped. For example, "<DIR>:Photos:Delete"
                    ' matches "Photos\a.jpg".
                    Continue While
                End If

                ' The rule name is always the last field. It is compared case-sensitively with the
                ' names written by ToString, and an unrecognized name falls through to Copy.
                VlRule = VlLine(VlLine.Length - 1)

                If VlRule = "DoNothing" Then
                    VlRdr.Close()
                    Return clsFile.EgRule.DoNothing
                End If
                If VlRule = "Delete" Then
                    VlRdr.Close()
                    Return clsFile.EgRule.Delete
                End If
                If VlRule = "Copy" Then
                    VlRdr.Close()
                    Return clsFile.EgRule.Copy
                End If
                If VlRule = "KeepLessRecent" Then
                    VlRdr.Close()
                    Return clsFile.EgRule.KeepLessRecent
                End If

                VlRdr.Close()
                Return clsFile.EgRule.Copy
            End If
        End While
        VlRdr.Close()
        Return clsFile.EgRule.Unknown
    End Function

    Public Shared Sub ShowWarning(ByVal VpStr As String)
        MessageBox.Show(VpStr, "Problème", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
    End Sub

    Public Shared Sub ShowInformation(ByVal VpStr As String)
        MessageBox.Show(VpStr, "Information", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
    End Sub

    ''' <summary>
    ''' Yes is the default button, so pressing Enter confirms.
    ''' </summary>
    Public Shared Function ShowQuestion(ByVal VpStr As String) As DialogResult
        Return (MessageBox.Show(VpStr, "Question", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1))
    End Function

#End Region

End Class
