' Remplaçant de SourceGrid2.dll : la grille du rapport (grdReport) de la fenêtre principale.
' Une grille dessinée à la main : des lignes de cellules (texte et couleur de fond), le
' défilement, le tri d'une plage de lignes, la sélection de lignes (clic, Ctrl+clic) et les
' événements de souris transmis aux comportements (CustomEvents) de la cellule visée.

#Region "Types simples"

Namespace SourceGrid2

    Public Enum ContextMenuStyle
        None
    End Enum

    Public Enum GridSpecialKeys
        [Default]
    End Enum

    ' Adresse d'une cellule
    Public Structure Position
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer

        Public Sub New(ByVal VpRow As Integer, ByVal VpColumn As Integer)
            Row = VpRow
            Column = VpColumn
        End Sub
    End Structure

    ' Plage de cellules, bornes comprises
    Public Class Range
        Friend ReadOnly VmStart, VmEnd As Position

        Public Sub New(ByVal VpStart As Position, ByVal VpEnd As Position)
            VmStart = VpStart
            VmEnd = VpEnd
        End Sub
    End Class

    Public Class PositionEventArgs
        Inherits EventArgs

        Public ReadOnly Property Cell As Cell
        Public ReadOnly Property Position As Position

        Friend Sub New(ByVal VpCell As Cell, ByVal VpPosition As Position)
            Cell = VpCell
            Position = VpPosition
        End Sub
    End Class

    ' Événement de souris : MouseEventArgs est en coordonnées client de la grille
    Public Class PositionMouseEventArgs
        Inherits PositionEventArgs

        Public ReadOnly Property MouseEventArgs As MouseEventArgs
        Public ReadOnly Property Grid As Grid

        Friend Sub New(ByVal VpCell As Cell, ByVal VpPosition As Position, ByVal VpMouse As MouseEventArgs, ByVal VpGrid As Grid)
            MyBase.New(VpCell, VpPosition)
            MouseEventArgs = VpMouse
            Grid = VpGrid
        End Sub
    End Class

End Namespace

#End Region

#Region "Cellules et comportements"

Namespace SourceGrid2.Cells.Real

    ' Une cellule : sa valeur (affichée par ToString), son fond et les comportements qui reçoivent ses événements
    Public Class Cell
        Public Property Value As Object
        Public Property BackColor As Color = Color.White
        Public Property Tag As Object
        Public ReadOnly Property Behaviors As New List(Of BehaviorModels.CustomEvents)

        Public Sub New(ByVal VpValue As Object)
            Value = VpValue
        End Sub

        Public Function GetValue(ByVal VpPosition As Position) As Object
            Return Value
        End Function
    End Class

End Namespace

Namespace SourceGrid2.BehaviorModels

    ' Comportement d'une cellule : la grille lève ces événements, avec elle-même pour sender
    Public Class CustomEvents
        Public Event Click As EventHandler(Of PositionEventArgs)
        Public Event DoubleClick As EventHandler(Of PositionEventArgs)
        Public Event MouseUp As EventHandler(Of PositionMouseEventArgs)

        Friend Sub OnClick(ByVal VpSender As Object, ByVal VpE As PositionEventArgs)
            RaiseEvent Click(VpSender, VpE)
        End Sub

        Friend Sub OnDoubleClick(ByVal VpSender As Object, ByVal VpE As PositionEventArgs)
            RaiseEvent DoubleClick(VpSender, VpE)
        End Sub

        Friend Sub OnMouseUp(ByVal VpSender As Object, ByVal VpE As PositionMouseEventArgs)
            RaiseEvent MouseUp(VpSender, VpE)
        End Sub
    End Class

End Namespace

#End Region

#Region "Lignes et sélection"

Namespace SourceGrid2

    ' Une ligne : une cellule (ou Nothing) par colonne ; elle se déplace d'un bloc au tri
    Public Class RowInfo
        Friend VmCells() As Cell
        Friend VmSelected As Boolean

        Friend Sub New(ByVal VpColumns As Integer)
            ReDim VmCells(VpColumns - 1)
        End Sub

        Public ReadOnly Property Cells(ByVal VpColumn As Integer) As Cell
            Get
                Return VmCells(VpColumn)
            End Get
        End Property
    End Class

    Public Class RowInfoCollection
        Private ReadOnly VmGrid As Grid
        Friend ReadOnly VmRows As New List(Of RowInfo)

        Friend Sub New(ByVal VpGrid As Grid)
            VmGrid = VpGrid
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return VmRows.Count
            End Get
        End Property

        ' Insert(Count) ajoute une ligne à la fin
        Public Sub Insert(ByVal VpIndex As Integer)
            VmRows.Insert(VpIndex, New RowInfo(VmGrid.ColumnsCount))
            VmGrid.Relayout()
        End Sub

        Public Sub Remove(ByVal VpIndex As Integer)
            VmRows.RemoveAt(VpIndex)
            VmGrid.Relayout()
        End Sub

        Public Sub RemoveRange(ByVal VpIndex As Integer, ByVal VpCount As Integer)
            VmRows.RemoveRange(VpIndex, VpCount)
            VmGrid.Relayout()
        End Sub
    End Class

    Public Class Selection
        Private ReadOnly VmRows As List(Of RowInfo)

        Friend Sub New(ByVal VpRows As List(Of RowInfo))
            VmRows = VpRows
        End Sub

        ' Les lignes choisies, dans l'ordre de la grille
        Public ReadOnly Property SelectedRows As RowInfo()
            Get
                Return VmRows.FindAll(Function(VlRow) VlRow.VmSelected).ToArray
            End Get
        End Property
    End Class

End Namespace

#End Region

#Region "Grille"

Namespace SourceGrid2

    ' La grille : hauteur de ligne fixe (Font.Height + 4), largeurs de colonne fixées par AutoSize
    Public Class Grid
        Inherits ScrollableControl

        Private VmWidths() As Integer = {}

        Public ReadOnly Property Rows As RowInfoCollection
        Public ReadOnly Property Selection As Selection
        Public Property AutoSizeMinHeight As Integer
        Public Property AutoSizeMinWidth As Integer
        ''' <summary>
        ''' The stub stores AutoStretchColumnsToFitWidth and AutoStretchRowsToFitHeight, but
        ''' AutoSize and Relayout never read them, so columns and rows keep their measured size. In
        ''' SourceGrid, the grid stretches them to fill its client area when these are set.
        ''' </summary>
        Public Property AutoStretchColumnsToFitWidth As Boolean
        Public Property AutoStretchRowsToFitHeight As Boolean
        Public Property ContextMenuStyle As ContextMenuStyle
        Public Property CustomSort As Boolean
        Public Property GridToolTipActive As Boolean
        Public Property SpecialKeys As GridSpecialKeys

        Public Sub New()
            Rows = New RowInfoCollection(Me)
            Selection = New Selection(Rows.VmRows)
            AutoScroll = True
            BackColor = SystemColors.Window
            DoubleBuffered = True
            SetStyle(ControlStyles.ResizeRedraw, True)
        End Sub

        Public ReadOnly Property RowsCount As Integer
            Get
                Return Rows.Count
            End Get
        End Property

        ' Une nouvelle colonne mesure 80 pixels jusqu'au prochain AutoSize
        Public Property ColumnsCount As Integer
            Get
                Return VmWidths.Length
            End Get
            Set(ByVal VpValue As Integer)
                Dim VlOld As Integer = VmWidths.Length
                ReDim Preserve VmWidths(VpValue - 1)
                For VlI As Integer = VlOld To VpValue - 1
                    VmWidths(VlI) = 80
                Next
                For Each VlRow As RowInfo In Rows.VmRows
                    ReDim Preserve VlRow.VmCells(VpValue - 1)
                Next
                Relayout()
            End Set
        End Property

        Default Public Property Item(ByVal VpRow As Integer, ByVal VpColumn As Integer) As Cell
            Get
                Return Rows.VmRows(VpRow).VmCells(VpColumn)
            End Get
            Set(ByVal VpValue As Cell)
                Rows.VmRows(VpRow).VmCells(VpColumn) = VpValue
                Invalidate()
            End Set
        End Property

        Public Function GetCell(ByVal VpPosition As Position) As Cell
            Return Me(VpPosition.Row, VpPosition.Column)
        End Function

        ' Chaque colonne prend la largeur de son texte le plus large (+ 8), au moins AutoSizeMinWidth
        Public Shadows Sub AutoSize()
            Using VlG As Graphics = CreateGraphics()
                For VlC As Integer = 0 To VmWidths.Length - 1
                    VmWidths(VlC) = AutoSizeMinWidth
                    For Each VlRow As RowInfo In Rows.VmRows
                        If VlRow.VmCells(VlC) IsNot Nothing Then
                            VmWidths(VlC) = Math.Max(VmWidths(VlC), CInt(Math.Ceiling(VlG.MeasureString(Convert.ToString(VlRow.VmCells(VlC).Value), Font).Width)) + 8)
                        End If
                    Next
                Next
            End Using
            Relayout()
        End Sub

        ' Trie les lignes de la plage selon leur cellule de la colonne VpKeyColumn ; les lignes se
        ' déplacent entières (cellules et sélection) et le tri est stable. Le comparateur reçoit les
        ' valeurs (Cell.Value) des deux cellules clés, par exemple les textes « 123 Ko », ou Nothing
        ' pour une cellule absente ; sans comparateur, les textes sont comparés selon la culture
        ' courante, sans tenir compte de la casse. VpAscending = False inverse l'ordre.
        Public Sub SortRangeRows(ByVal VpRange As Range, ByVal VpKeyColumn As Integer, ByVal VpAscending As Boolean, ByVal VpComparer As IComparer)
            Dim VlStart As Integer = VpRange.VmStart.Row
            Dim VlRows As List(Of RowInfo) = Rows.VmRows.GetRange(VlStart, VpRange.VmEnd.Row - VlStart + 1)
            Dim VlOrder() As Integer = Enumerable.Range(0, VlRows.Count).ToArray

            Array.Sort(VlOrder, Function(VlA As Integer, VlB As Integer)
                                    Dim VlCellA As Cell = VlRows(VlA).VmCells(VpKeyColumn)
                                    Dim VlCellB As Cell = VlRows(VlB).VmCells(VpKeyColumn)
                                    Dim VlValA As Object = If(VlCellA Is Nothing, Nothing, VlCellA.Value)
                                    Dim VlValB As Object = If(VlCellB Is Nothing, Nothing, VlCellB.Value)
                                    Dim VlResult As Integer
                                    If VpComparer Is Nothing Then
                                        VlResult = String.Compare(Convert.ToString(VlValA), Convert.ToString(VlValB), True)
                                    Else
                                        VlResult = VpComparer.Compare(VlValA, VlValB)
                                    End If
                                    If Not VpAscending Then VlResult = -VlResult
                                    Return If(VlResult = 0, VlA.CompareTo(VlB), VlResult)
                                End Function)
            For VlI As Integer = 0 To VlOrder.Length - 1
                Rows.VmRows(VlStart + VlI) = VlRows(VlOrder(VlI))
            Next
            Invalidate()
        End Sub

        Private ReadOnly Property RowHeight As Integer
            Get
                Return Math.Max(Font.Height + 4, AutoSizeMinHeight)
            End Get
        End Property

        ' Taille du contenu pour les barres de défilement, puis redessin
        Friend Sub Relayout()
            AutoScrollMinSize = New Size(VmWidths.Sum(), Rows.Count * RowHeight)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim VlH As Integer = RowHeight
            Dim VlLast As Integer = Math.Min(Rows.Count - 1, (ClientSize.Height - AutoScrollPosition.Y) \ VlH)

            e.Graphics.TranslateTransform(AutoScrollPosition.X, AutoScrollPosition.Y)
            Using VlFormat As New StringFormat(StringFormatFlags.NoWrap)
                VlFormat.LineAlignment = StringAlignment.Center
                VlFormat.Trimming = StringTrimming.EllipsisCharacter
                ' Seules les lignes visibles sont dessinées
                For VlR As Integer = -AutoScrollPosition.Y \ VlH To VlLast
                    Dim VlRow As RowInfo = Rows.VmRows(VlR)
                    Dim VlX As Integer = 0
                    For VlC As Integer = 0 To VmWidths.Length - 1
                        Dim VlRect As New Rectangle(VlX, VlR * VlH, VmWidths(VlC), VlH)
                        Dim VlCell As Cell = VlRow.VmCells(VlC)
                        If VlRow.VmSelected Then
                            e.Graphics.FillRectangle(SystemBrushes.Highlight, VlRect)
                        ElseIf VlCell IsNot Nothing Then
                            Using VlBrush As New SolidBrush(VlCell.BackColor)
                                e.Graphics.FillRectangle(VlBrush, VlRect)
                            End Using
                        End If
                        If VlCell IsNot Nothing Then
                            e.Graphics.DrawString(Convert.ToString(VlCell.Value), Font, If(VlRow.VmSelected, SystemBrushes.HighlightText, Brushes.Black),
                                                  New RectangleF(VlX + 3, VlR * VlH, VmWidths(VlC) - 3, VlH), VlFormat)
                        End If
                        e.Graphics.DrawRectangle(Pens.LightGray, VlRect)
                        VlX += VmWidths(VlC)
                    Next
                Next
            End Using
        End Sub

#Region "Souris"

        ' Position de la cellule sous le point (coordonnées client) ; Row = -1 hors de la grille
        Private Function HitTest(ByVal VpE As MouseEventArgs) As Position
            Dim VlX As Integer = VpE.X - AutoScrollPosition.X
            Dim VlRow As Integer = (VpE.Y - AutoScrollPosition.Y) \ RowHeight

            If VpE.Y - AutoScrollPosition.Y >= 0 AndAlso VlRow < Rows.Count Then
                For VlC As Integer = 0 To VmWidths.Length - 1
                    If VlX >= 0 AndAlso VlX < VmWidths(VlC) Then Return New Position(VlRow, VlC)
                    VlX -= VmWidths(VlC)
                Next
            End If
            Return New Position(-1, -1)
        End Function

        Private Function CellAt(ByVal VpPosition As Position) As Cell
            If VpPosition.Row < 0 Then Return Nothing
            Return Me(VpPosition.Row, VpPosition.Column)
        End Function

        ' Clic gauche : la ligne seule est choisie ; avec Ctrl, elle entre ou sort de la sélection
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Dim VlPos As Position = HitTest(e)
            If e.Button <> MouseButtons.Left OrElse VlPos.Row < 0 Then Return

            Dim VlRow As RowInfo = Rows.VmRows(VlPos.Row)
            If (ModifierKeys And Keys.Control) = Keys.Control Then
                VlRow.VmSelected = Not VlRow.VmSelected
            Else
                For Each VlOther As RowInfo In Rows.VmRows
                    VlOther.VmSelected = False
                Next
                VlRow.VmSelected = True
            End If
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            Dim VlPos As Position = HitTest(e)
            Dim VlCell As Cell = CellAt(VlPos)
            If VlCell Is Nothing OrElse e.Button <> MouseButtons.Left Then Return
            For Each VlBehavior As BehaviorModels.CustomEvents In VlCell.Behaviors
                VlBehavior.OnClick(Me, New PositionEventArgs(VlCell, VlPos))
            Next
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            Dim VlPos As Position = HitTest(e)
            Dim VlCell As Cell = CellAt(VlPos)
            If VlCell Is Nothing OrElse e.Button <> MouseButtons.Left Then Return
            For Each VlBehavior As BehaviorModels.CustomEvents In VlCell.Behaviors
                VlBehavior.OnDoubleClick(Me, New PositionEventArgs(VlCell, VlPos))
            Next
        End Sub

        ' Tous les boutons
        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            Dim VlPos As Position = HitTest(e)
            Dim VlCell As Cell = CellAt(VlPos)
            If VlCell Is Nothing Then Return
            For Each VlBehavior As BehaviorModels.CustomEvents In VlCell.Behaviors
                VlBehavior.OnMouseUp(Me, New PositionMouseEventArgs(VlCell, VlPos, e, Me))
            Next
        End Sub

#End Region

    End Class

End Namespace

#End Region
