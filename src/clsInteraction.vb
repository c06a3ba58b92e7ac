'Transmission d'un chemin d'une instance de SyncMX à une autre : le texte voyage dans LParam sous forme d'atome global
Public Class clsInteraction

    Public Event eMsgReceived(ByVal VpPath As String)

#Region "APIs"
    Private Declare Function GlobalAddAtom Lib "kernel32" Alias "GlobalAddAtomA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpString As String) As UShort
    Private Declare Function GlobalGetAtomName Lib "kernel32" Alias "GlobalGetAtomNameA" (ByVal nAtom As UShort, ByVal lpBuffer As StringBuilder, ByVal nSize As Integer) As Integer
    Private Declare Function GlobalDeleteAtom Lib "kernel32" (ByVal nAtom As UShort) As UShort
    Private Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
#End Region

    'Envoi : le destinataire libère l'atome, sauf si le message n'a pas pu partir
    Public Sub PostMsg(ByVal VpHwnd As Long, ByVal VpMsg As Long, ByVal VpWParam As Long, ByVal VpText As String)
        Dim VlAtom As UShort = GlobalAddAtom(VpText)
        If PostMessage(New IntPtr(VpHwnd), CInt(VpMsg), New IntPtr(VpWParam), New IntPtr(VlAtom)) = 0 Then GlobalDeleteAtom(VlAtom)
    End Sub

    'Réception : relit le texte de l'atome
    Public Sub BuildMessage(ByVal VpLParam As IntPtr)
        Dim VlAtom As UShort = CUShort(VpLParam.ToInt32)
        Dim VlText As New StringBuilder(512)

        GlobalGetAtomName(VlAtom, VlText, VlText.Capacity)
        GlobalDeleteAtom(VlAtom)
        RaiseEvent eMsgReceived(VlText.ToString)
    End Sub

End Class
