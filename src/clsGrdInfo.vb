'Nombre de lignes de chaque section du récapitulatif, pour le tri de la grille
Public Class clsGrdInfo

    Public Property Files12 As Int32
    Public Property Files21 As Int32
    Public Property DelFiles1 As Int32
    Public Property DelFiles2 As Int32

    Public Sub New(ByVal VpFiles12 As Int32, ByVal VpFiles21 As Int32, ByVal VpDelFiles1 As Int32, ByVal VpDelFiles2 As Int32)
        Files12 = VpFiles12
        Files21 = VpFiles21
        DelFiles1 = VpDelFiles1
        DelFiles2 = VpDelFiles2
    End Sub

End Class
