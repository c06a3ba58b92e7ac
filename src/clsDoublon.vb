'Un groupe de fichiers de même nom (et de même taille avec MatchSize) sur une source
Public Class clsDoublon

    Public Property Groupe As New ArrayList
    Public Property Racine As String        'Racine à laquelle les chemins du groupe sont relatifs

    Public Sub New(ByVal VpFile1 As clsFile, ByVal VpFile2 As clsFile, ByVal VpRoot As String)
        Groupe.Add(VpFile1)
        Groupe.Add(VpFile2)
        Racine = VpRoot
    End Sub

    Public Sub AddDoublon(ByVal VpFile As clsFile)
        Groupe.Add(VpFile)
    End Sub

    Public Function GetDoublon(ByVal VpIndex As Int32) As clsFile
        Return DirectCast(Groupe(VpIndex), clsFile)
    End Function

    'Taille d'un élément du groupe
    Public ReadOnly Property Size As Int64
        Get
            Return GetDoublon(0).Size
        End Get
    End Property

End Class
