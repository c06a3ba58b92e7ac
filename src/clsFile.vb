'Un fichier d'une source : chemin relatif, date, taille, état de la comparaison et règle de synchronisation
Public Class clsFile

#Region "Enumérations"
    Public Enum EgStatus
        LessRecent
        MostRecent
        OnlyMe
        Equal
    End Enum

    Public Enum EgRule
        Unknown
        DoNothing
        Copy
        KeepLessRecent
        Delete
    End Enum
#End Region

#Region "Propriétés"
    Public Property Path As String          'Chemin relatif à la racine, dossiers séparés par "\"
    Public Property Nom As String
    Public Property Root As String          'Racine de la source, terminée par "\"
    Public Property Size As Int64
    Public Property DateModif As Date       'UTC
    Public Property Etat As EgStatus = EgStatus.OnlyMe
    Public Property Rule As EgRule
    Public Property RulePermanent As Boolean
    Public Property IsDoublon As Boolean
    <XmlIgnore()> Public Property RefFile As clsFile      'Le correspondant sur l'autre source
    <XmlIgnore()> Public Property RefNode As TreeNode     'Le noeud de son répertoire
#End Region

#Region "Constructeurs"
    'Pour la sérialisation de l'empreinte
    Public Sub New()
    End Sub

    Public Sub New(ByVal VpFile As FileInfo, ByVal VpRoot As String)
        'Sous Mono les chemins complets sont écrits avec "/" : la racine garde sa forme mais finit par "\"
        Root = VpRoot.TrimEnd("/"c, "\"c) & "\"
        Path = VpFile.FullName.Replace("/", "\").Substring(Root.Length)
        Nom = VpFile.Name
        Size = VpFile.Length
        DateModif = VpFile.LastWriteTimeUtc

        'Règle permanente de SyncMX.cfg, sinon copie
        Rule = GetProperRule(Path)
        RulePermanent = (Rule <> EgRule.Unknown)
        If Not RulePermanent Then Rule = EgRule.Copy
    End Sub
#End Region

#Region "Méthodes"
    Public Sub SetDateModif(ByVal VpDate As Date, ByVal VpRoot As String)
        If VpRoot = "" Then VpRoot = Root
        DateModif = VpDate.ToUniversalTime
        File.SetLastWriteTimeUtc(VpRoot & Path, DateModif)
    End Sub

    'Supprime un fichier, même en lecture seule
    Public Shared Sub SecureDelete(ByVal VpFullPath As String)
        Try
            If Not File.Exists(VpFullPath) Then Exit Sub
            File.SetAttributes(VpFullPath, FileAttributes.Normal)
            File.Delete(VpFullPath)
        Catch ex As Exception
            ShowWarning("Impossible de supprimer le fichier" & vbCrLf & VpFullPath)
        End Try
    End Sub

    'Listes séparées par des caractères nuls et terminées par deux, une cible par source
    Public Shared Sub CopyFiles(ByVal VpFiles() As String, ByVal VpFrom As String, ByVal VpTo As String)
        Dim VlSource As New StringBuilder
        Dim VlTarget As New StringBuilder

        If VpFiles.Length = 0 Then Exit Sub
        For Each VlFile As String In VpFiles
            VlSource.Append(VpFrom & VlFile & vbNullChar)
            VlTarget.Append(VpTo & VlFile & vbNullChar)
        Next
        VlSource.Append(vbNullChar)
        VlTarget.Append(vbNullChar)
        clsFileCopy.CopyFiles(VlSource, VlTarget)
    End Sub

    Public Shared Sub DeleteFiles(ByVal VpFiles As ArrayList, ByVal VpRoot As String)
        For Each VlFile As String In VpFiles
            SecureDelete(VpRoot & VlFile)
        Next
    End Sub
#End Region

End Class
