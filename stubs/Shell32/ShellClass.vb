' Remplaçant de Interop.Shell32.dll (ShellClass) : à la place de l'Explorateur,
' annonce sur la sortie standard le dossier qu'on lui demande d'ouvrir.
Namespace Shell32

    Public Class ShellClass

        ' Une ligne par dossier demandé, écrite aussitôt
        Public Sub Explore(ByVal VpDir As Object)
            Console.WriteLine("Explorer : " & VpDir)
            Console.Out.Flush()
        End Sub

    End Class

End Namespace
