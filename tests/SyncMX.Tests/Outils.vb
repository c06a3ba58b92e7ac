'Outils des tests : la fenêtre démarrée comme le fait SyncMX.exe, des sources sur disque, les réponses aux boîtes modales
Imports System.Reflection
Imports System.Runtime.InteropServices

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Outils

#Region "Programme"
    'Les arguments que le programme lit par Environment.GetCommandLineArgs (API d'accueil de Mono)
    <DllImport("__Internal")>
    Private Shared Function mono_runtime_set_main_args(ByVal argc As Integer, <MarshalAs(UnmanagedType.LPArray, ArraySubType:=UnmanagedType.LPStr)> ByVal argv() As String) As Integer
    End Function

    Public Shared ReadOnly VgExe As String = Environment.GetCommandLineArgs()(0)
    Public Shared ReadOnly VgDir As String = Application.StartupPath

    'Fichiers du programme remis à leur état livré
    Public Shared Sub Reinitialiser()
        File.Copy(VgDir & "/SyncMX.ini.orig", VgDir & "/SyncMX.ini", True)
        File.Delete(VgDir & "/SyncMX.cfg")
        File.Delete(VgDir & "/SyncMX.log")
        clsModule.VgCancel = False
    End Sub

    'Démarre la fenêtre comme "SyncMX.exe VpArgs..."
    Public Shared Function Demarrer(ParamArray VpArgs() As String) As MainForm
        Dim VlArgs As New List(Of String) From {VgExe}
        VlArgs.AddRange(VpArgs)
        mono_runtime_set_main_args(VlArgs.Count, VlArgs.ToArray)
        Dim VlForm As New MainForm
        VlForm.Show()
        Application.DoEvents()
        Return VlForm
    End Function

    Public Shared Sub Fermer(ByVal VpForm As Form)
        VpForm.Close()
        VpForm.Dispose()
        mono_runtime_set_main_args(1, {VgExe})
    End Sub

    'Membre privé de la fenêtre (contrôle, champ)
    Public Shared Function Champ(ByVal VpObj As Object, ByVal VpName As String) As Object
        Return VpObj.GetType.GetField(VpName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(VpObj)
    End Function

    'Clic sur un menu ou un bouton, comme l'utilisateur
    Public Shared Sub Cliquer(ByVal VpForm As Form, ByVal VpName As String)
        DirectCast(Champ(VpForm, VpName), ToolStripItem).PerformClick()
        Application.DoEvents()
    End Sub

    'Titre de la section du récapitulatif qui porte ce chemin ("" s'il n'y est pas)
    Public Shared Function Section(ByVal VpForm As Form, ByVal VpPath As String) As String
        Dim VlGrid As Object = Champ(VpForm, "grdReport"), VlTitre As String = ""
        For VlI As Integer = 0 To VlGrid.RowsCount - 1
            Dim VlCell As Object = VlGrid(VlI, 0)
            If VlCell.BackColor = Color.Yellow Then VlTitre = VlCell.Value
            If VlCell.Value = VpPath Then Return VlTitre
        Next
        Return ""
    End Function

    'Méthode privée de la fenêtre
    Public Shared Function Appel(ByVal VpObj As Object, ByVal VpName As String, ParamArray VpArgs() As Object) As Object
        Return VpObj.GetType.GetMethod(VpName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(VpObj, VpArgs)
    End Function
#End Region

#Region "Sources"
    'Un dossier temporaire neuf, terminé par "/"
    Public Shared Function Dossier() As String
        Dim VlDir As String = Path.Combine(Path.GetTempPath, "syncmx-" & Guid.NewGuid.ToString("N")) & "/"
        Directory.CreateDirectory(VlDir)
        Return VlDir
    End Function

    'Écrit un fichier (chemin relatif avec "/") daté en UTC
    Public Shared Sub Fichier(ByVal VpRoot As String, ByVal VpRel As String, ByVal VpText As String, ByVal VpDate As Date)
        Dim VlPath As String = VpRoot & VpRel
        Directory.CreateDirectory(Path.GetDirectoryName(VlPath))
        File.WriteAllText(VlPath, VpText)
        File.SetLastWriteTimeUtc(VlPath, VpDate)
    End Sub
#End Region

#Region "Boîtes modales"
    'Textes des boîtes de message vues, dans l'ordre
    Public Shared VgMessages As New List(Of String)

    'Répond dans l'ordre aux prochaines fenêtres modales : chaque action reçoit la fenêtre ouverte
    Public Shared Sub Repondre(ParamArray VpActions() As Action(Of Form))
        Dim VlQueue As New Queue(Of Action(Of Form))(VpActions)
        Dim VlDone As New HashSet(Of Form)
        Dim VlTimer As New Timer With {.Interval = 50}
        AddHandler VlTimer.Tick,
            Sub()
                For Each VlForm As Form In Application.OpenForms
                    If Not VlForm.Modal OrElse VlDone.Contains(VlForm) OrElse Not VlForm.Visible Then Continue For
                    VlDone.Add(VlForm)
                    If VlForm.GetType.Name = "MessageBoxForm" Then VgMessages.Add(Champ(VlForm, "msgbox_text"))
                    VlQueue.Dequeue()(VlForm)
                    If VlQueue.Count = 0 Then VlTimer.Stop()
                    Exit For
                Next
            End Sub
        VlTimer.Start()
    End Sub

    Public Shared Function Bouton(ByVal VpResult As DialogResult) As Action(Of Form)
        Return Sub(VpForm) VpForm.DialogResult = VpResult
    End Function
#End Region

End Class

'Base des classes de test : fichiers du programme remis à neuf avant chaque test, fenêtres fermées après
Public MustInherit Class TestsFenetre
    Implements IDisposable

    Public Sub New()
        Outils.Reinitialiser()
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Application.OpenForms.Cast(Of Form).ToList.ForEach(AddressOf Outils.Fermer)
    End Sub

End Class
