' Tient lieu du serveur de mises à jour de l'éditeur (hôte updates.example, constantes CgURL1..CgURL4) :
' un petit serveur HTTP sur 127.0.0.1 qui sert un dossier selon le chemin de l'URL demandée
' (GET /upload/SyncMX/Updates/TimeStamp.txt -> <dossier>/upload/SyncMX/Updates/TimeStamp.txt, sinon 404).
' Il reçoit aussi les requêtes de mandataire (http_proxy) dont la ligne porte l'URL absolue.
' Usage : mono UpdateServer.exe <dossier> [port]   (affiche le port écouté, tourne jusqu'à son arrêt)
Public Class clsUpdateServer

#Region "Déclarations"
    Private Const CgPortDefaut As Integer = 8080
    Private VmDossier As String
    Private VmEcoute As TcpListener
#End Region

#Region "Programme"
    Public Shared Sub Main(ByVal VpArgs() As String)
        Dim VlServeur As New clsUpdateServer(VpArgs(0), If(VpArgs.Length > 1, CInt(VpArgs(1)), CgPortDefaut))
        VlServeur.Start()
        Console.WriteLine(VlServeur.Port)
        Thread.Sleep(Timeout.Infinite)
    End Sub
#End Region

#Region "Serveur"
    'Port 0 : un port libre quelconque, connu après Start()
    Public Sub New(ByVal VpDossier As String, ByVal VpPort As Integer)
        VmDossier = Path.GetFullPath(VpDossier)
        VmEcoute = New TcpListener(IPAddress.Loopback, VpPort)
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(VmEcoute.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Public Sub Start()
        VmEcoute.Start()
        Dim VlFil As New Thread(AddressOf Boucle)
        VlFil.IsBackground = True
        VlFil.Start()
    End Sub

    Public Sub [Stop]()
        VmEcoute.Stop()
    End Sub

    'Une requête à la fois, jusqu'à l'arrêt de l'écoute
    Private Sub Boucle()
        Dim VlClient As TcpClient
        Do
            Try
                VlClient = VmEcoute.AcceptTcpClient()
            Catch
                Exit Do
            End Try
            Try
                Servir(VlClient.GetStream())
            Catch
                'Client parti en cours de route
            End Try
            VlClient.Close()
        Loop
    End Sub

    Private Sub Servir(ByVal VpFlux As NetworkStream)
        Dim VlLecteur As New StreamReader(VpFlux, Encoding.ASCII)
        Dim VlCible As String = VlLecteur.ReadLine().Split(" "c)(1)
        While VlLecteur.ReadLine() <> ""
        End While
        'URL absolue (mandataire) ou chemin seul : on ne garde que le chemin
        Dim VlChemin As String = Uri.UnescapeDataString(New Uri(New Uri("http://updates.example/"), VlCible).AbsolutePath)
        Dim VlFichier As String = Path.Combine(VmDossier, VlChemin.TrimStart("/"c))
        Dim VlCorps() As Byte = New Byte() {}
        Dim VlStatut As String = "404 Not Found"
        If File.Exists(VlFichier) Then
            VlCorps = File.ReadAllBytes(VlFichier)
            VlStatut = "200 OK"
        End If
        Dim VlEntete() As Byte = Encoding.ASCII.GetBytes("HTTP/1.1 " & VlStatut & vbCrLf & "Content-Type: application/octet-stream" & vbCrLf &
                                                         "Content-Length: " & VlCorps.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
        VpFlux.Write(VlEntete, 0, VlEntete.Length)
        VpFlux.Write(VlCorps, 0, VlCorps.Length)
    End Sub
#End Region

End Class
