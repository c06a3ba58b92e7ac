' Remplaçant de Win7Taskbar.dll : la progression affichée sur le bouton de la
' barre des tâches de Windows 7. Sans barre des tâches ici, elle garde seulement son état.
Namespace Win7Taskbar

    Public Class Windows7ProgressBar

        ' VpForm : la fenêtre dont le bouton porterait la progression
        Public Sub New(ByVal VpForm As Form)
        End Sub

        Public Property Maximum As Integer = 100
        Public Property Value As Integer
        Public Property Style As ProgressBarStyle = ProgressBarStyle.Blocks
        Public Property ShowInTaskbar As Boolean

        ' Avance de VpN sans dépasser le maximum
        Public Sub Increment(ByVal VpN As Integer)
            Value = Math.Min(Value + VpN, Maximum)
        End Sub

    End Class

End Namespace
