' Tient lieu de l'installateur de l'éditeur (Updater.exe, constante CgUpdater), lancé par SyncMX
' une fois SyncMX.new téléchargé dans le dossier du programme : attend la fin de SyncMX,
' met SyncMX.new à la place de SyncMX.exe (dans le dossier d'Updater.exe) et relance SyncMX.
Module modUpdater

    Public Const CgAttente As Integer = 60 'secondes

    Sub Main()
        'SyncMX lance « <dossier>\Updater.exe » : sous Mono, seul le chemin de l'assemblage donne le bon dossier
        Dim VlDossier As String = Path.GetDirectoryName(Reflection.Assembly.GetEntryAssembly().Location.Replace("\"c, Path.DirectorySeparatorChar))
        Dim VlExe As String = Path.Combine(VlDossier, "SyncMX.exe")
        Dim VlLimite As Date = Now.AddSeconds(CgAttente)

        'Attente de la fermeture de SyncMX (abandon si elle tarde trop)
        While SyncMXOuvert()
            If Now > VlLimite Then Return
            Threading.Thread.Sleep(250)
        End While

        'Remplacement : le déplacement garde la date fixée par SyncMX sur SyncMX.new
        File.Delete(VlExe)
        File.Move(Path.Combine(VlDossier, "SyncMX.new"), VlExe)
        Process.Start(VlExe)
    End Sub

    'Sous Mono, un programme .NET porte pour les autres le nom « mono-sgen » :
    'on cherche alors SyncMX.exe parmi les arguments de sa ligne de commande (/proc)
    Private Function SyncMXOuvert() As Boolean
        For Each VlProcess As Process In Process.GetProcesses()
            Try
                If VlProcess.ProcessName = "SyncMX" Then Return True
                If File.ReadAllText("/proc/" & VlProcess.Id & "/cmdline").Contains("SyncMX.exe" & vbNullChar) Then Return True
            Catch
                'Processus déjà terminé, ou pas de /proc (Windows)
            End Try
        Next
        Return False
    End Function

End Module
