' Remplaçant de SandBar.dll : la barre d'état (StatusBar) et les conteneurs à titre
' (ContainerBar) de la fenêtre principale, avec leurs éléments et leurs boutons.
Namespace TD.SandBar

#Region "Éléments"

    Public Enum ToolBarLayout
        Horizontal
    End Enum

    ' Élément de barre : un texte, redessiné par la barre qui le porte
    Public Class ToolbarItemBase
        Private VmText As String = ""
        Friend VmOwner As Control

        Public Property Text As String
            Get
                Return VmText
            End Get
            Set(ByVal VpValue As String)
                VmText = VpValue
                If VmOwner IsNot Nothing Then VmOwner.Invalidate()
            End Set
        End Property
    End Class

    Public Class StatusBarItem
        Inherits ToolbarItemBase
    End Class

    ' Bouton d'un ContainerBar : un clic lève Activate
    Public Class ButtonItem
        Inherits ToolbarItemBase

        Public Event Activate(ByVal sender As Object, ByVal e As EventArgs)
        Public Property Icon As Icon

        Friend Sub PerformActivate()
            RaiseEvent Activate(Me, EventArgs.Empty)
        End Sub
    End Class

    ' Éléments d'une barre : chaque ajout est rattaché à la barre, qui se remet en page
    Public Class ToolbarItemCollection
        Inherits System.Collections.ObjectModel.Collection(Of ToolbarItemBase)

        Private ReadOnly VmOwner As Control

        Friend Sub New(ByVal VpOwner As Control)
            VmOwner = VpOwner
        End Sub

        Public Sub AddRange(ByVal VpItems() As ToolbarItemBase)
            For Each VlItem As ToolbarItemBase In VpItems
                Add(VlItem)
            Next
        End Sub

        Protected Overrides Sub InsertItem(ByVal VpIndex As Integer, ByVal VpItem As ToolbarItemBase)
            MyBase.InsertItem(VpIndex, VpItem)
            VpItem.VmOwner = VmOwner
            VmOwner.PerformLayout()
            VmOwner.Invalidate()
        End Sub
    End Class

    Public Class FlatComboBox
        Inherits ComboBox
    End Class

#End Region

#Region "Barre d'état"

    Public Class StatusBar
        Inherits Control

        Public Sub New()
            Items = New ToolbarItemCollection(Me)
            Dock = DockStyle.Bottom
            SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        End Sub

        Public ReadOnly Property Items As ToolbarItemCollection
        Public Property Guid As Guid
        Public Property OwnerForm As Form
        Public Property StretchItem As ToolbarItemBase

        ' Les éléments à la suite, séparés d'un trait ; StretchItem prend la place restante
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim VlWidths(Items.Count - 1) As Integer
            Dim VlOthers As Integer
            For VlI As Integer = 0 To Items.Count - 1
                VlWidths(VlI) = TextRenderer.MeasureText(Items(VlI).Text, Font).Width + 8
                If Items(VlI) IsNot StretchItem Then VlOthers += VlWidths(VlI)
            Next
            e.Graphics.DrawLine(SystemPens.ControlDark, 0, 0, Width, 0)
            Dim VlX As Integer = 2
            For VlI As Integer = 0 To Items.Count - 1
                If Items(VlI) Is StretchItem Then VlWidths(VlI) = Math.Max(VlWidths(VlI), Width - 4 - VlOthers)
                TextRenderer.DrawText(e.Graphics, Items(VlI).Text, Font, New Rectangle(VlX, 1, VlWidths(VlI), Height - 1), ForeColor,
                                      TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
                VlX += VlWidths(VlI)
                e.Graphics.DrawLine(SystemPens.ControlDark, VlX - 1, 3, VlX - 1, Height - 3)
            Next
        End Sub
    End Class

#End Region

#Region "Conteneur à titre"

    ' Bande de titre, rangée de boutons s'il a des éléments, puis son panneau client
    Public Class ContainerBar
        Inherits Control

        Private Const CgBorder As Integer = 2
        Private Const CgCaption As Integer = 25
        Private Const CgButtons As Integer = 22

        Public Sub New()
            Items = New ToolbarItemCollection(Me)
            SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        End Sub

        Public ReadOnly Property Items As ToolbarItemCollection
        ''' <summary>
        ''' In this stub these properties are only stored, and nothing here reads them for painting,
        ''' layout or mouse handling. A bar set as Closable or Movable therefore shows no close
        ''' button and cannot be dragged, unlike the SandBar control.
        ''' </summary>
        Public Property AddRemoveButtonsVisible As Boolean
        Public Property Closable As Boolean
        Public Property DrawActionsButton As Boolean
        Public Property Flow As ToolBarLayout
        Public Property Guid As Guid
        Public Property Movable As Boolean

        ' La zone cliente, où se loge le panneau (Dock = Fill)
        Public Overrides ReadOnly Property DisplayRectangle As Rectangle
            Get
                Dim VlTop As Integer = CgBorder + CgCaption + If(Items.Count > 0, CgButtons, 0)
                Return New Rectangle(CgBorder, VlTop, Math.Max(0, Width - 2 * CgBorder), Math.Max(0, Height - VlTop - CgBorder))
            End Get
        End Property

        ' Le Designer place le panneau pendant SuspendLayout : on le remet à sa place à la création
        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            PerformLayout()
        End Sub

        ' Place des boutons, de gauche à droite sous le titre
        Private Function ButtonRects() As Rectangle()
            Dim VlRects(Items.Count - 1) As Rectangle
            Dim VlX As Integer = CgBorder
            For VlI As Integer = 0 To Items.Count - 1
                Dim VlButton As ButtonItem = TryCast(Items(VlI), ButtonItem)
                Dim VlW As Integer = TextRenderer.MeasureText(Items(VlI).Text, Font).Width + 12
                If VlButton IsNot Nothing AndAlso VlButton.Icon IsNot Nothing Then VlW += 20
                VlRects(VlI) = New Rectangle(VlX, CgBorder + CgCaption, VlW, CgButtons - 1)
                VlX += VlW + 2
            Next
            Return VlRects
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim VlG As Graphics = e.Graphics
            VlG.DrawRectangle(SystemPens.ControlDark, 0, 0, Width - 1, Height - 1)
            ' Titre
            Dim VlCaption As New Rectangle(CgBorder, CgBorder, Width - 2 * CgBorder, CgCaption - 2)
            VlG.FillRectangle(SystemBrushes.ActiveCaption, VlCaption)
            Using VlFont As New Font(Font, FontStyle.Bold)
                TextRenderer.DrawText(VlG, Text, VlFont, VlCaption, SystemColors.ActiveCaptionText,
                                      TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
            End Using
            ' Boutons : icône éventuelle puis texte
            Dim VlRects() As Rectangle = ButtonRects()
            For VlI As Integer = 0 To Items.Count - 1
                Dim VlRect As Rectangle = VlRects(VlI)
                Dim VlButton As ButtonItem = TryCast(Items(VlI), ButtonItem)
                ControlPaint.DrawButton(VlG, VlRect, ButtonState.Normal)
                If VlButton IsNot Nothing AndAlso VlButton.Icon IsNot Nothing Then
                    VlG.DrawIcon(VlButton.Icon, New Rectangle(VlRect.X + 4, VlRect.Y + (VlRect.Height - 16) \ 2, 16, 16))
                    VlRect = New Rectangle(VlRect.X + 20, VlRect.Y, VlRect.Width - 20, VlRect.Height)
                End If
                TextRenderer.DrawText(VlG, Items(VlI).Text, Font, VlRect, ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            Next
        End Sub

        ' Un clic gauche sur un bouton lève son Activate
        Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            If e.Button <> MouseButtons.Left Then Return
            Dim VlRects() As Rectangle = ButtonRects()
            For VlI As Integer = 0 To VlRects.Length - 1
                If VlRects(VlI).Contains(e.Location) AndAlso TypeOf Items(VlI) Is ButtonItem Then DirectCast(Items(VlI), ButtonItem).PerformActivate()
            Next
        End Sub
    End Class

    ' Zone cliente d'un ContainerBar : remplit la place sous le titre et les boutons
    Public Class ContainerBarClientPanel
        Inherits Panel

        Public Sub New()
            Dock = DockStyle.Fill
        End Sub
    End Class

#End Region

End Namespace
