' Stand-in for the bought grid control C1.Win.C1FlexGrid.C1FlexGrid, with only the members that
' Month Viewer uses. It really shows the grid: row 0 holds the captions, each column is drawn in its
' width (0 hides it), the current row is marked, a click makes a row the current one, a scroll bar
' reaches the rows below, and nothing is painted while Redraw is False. Settings that no job reads
' are plain properties.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms

Namespace C1.Win.C1FlexGrid

    Public Enum AllowSortingEnum
        None
    End Enum

    Public Enum HighLightEnum
        Never
    End Enum

    Public Enum KeyActionEnum
        MoveAcross
    End Enum

    Public Enum SelectionModeEnum
        RowRange
    End Enum

    Public Enum ImageAlignEnum
        LeftTop
    End Enum

    Public Enum TextAlignEnum
        LeftTop
    End Enum

    Public Class CellBorder
        Public Property Color As Color
    End Class

    Public Class CellStyle
        Public Property BackColor As Color = SystemColors.Window
        Public Property ForeColor As Color = SystemColors.WindowText
        Public Property Font As Font
        Public Property ImageAlign As ImageAlignEnum
        Public Property ImageSpacing As Integer
        Public Property Margins As System.Drawing.Printing.Margins
        Public Property TextAlign As TextAlignEnum
        Public ReadOnly Property Border As New CellBorder
    End Class

    Public Class CellStyleCollection
        Public ReadOnly Property Alternate As New CellStyle
        Public ReadOnly Property EmptyArea As New CellStyle
        Public ReadOnly Property Fixed As New CellStyle
        Public ReadOnly Property Focus As New CellStyle
        Public ReadOnly Property Frozen As New CellStyle
        Public ReadOnly Property Highlight As New CellStyle
        Public ReadOnly Property Normal As New CellStyle
        Public ReadOnly Property Search As New CellStyle
    End Class

    Public Class Column
        Private ReadOnly grid As C1FlexGrid
        Private ReadOnly index As Integer
        Public Property Width As Integer = 60

        Friend Sub New(ByVal grid As C1FlexGrid, ByVal index As Integer)
            Me.grid = grid
            Me.index = index
        End Sub

        Public Property Caption As String
            Get
                Return CStr(grid(0, index))
            End Get
            Set(ByVal value As String)
                grid(0, index) = value
            End Set
        End Property
    End Class

    Public Class ColumnCollection
        Private ReadOnly grid As C1FlexGrid
        Private ReadOnly list As New List(Of Column)
        ''' <summary>
        ''' Starts at 0 here, so no column takes the fixed style until this is set; C1FlexGrid
        ''' itself starts with one fixed column.
        ''' </summary>
        Public Property Fixed As Integer

        Friend Sub New(ByVal grid As C1FlexGrid)
            Me.grid = grid
        End Sub

        Public Property Count As Integer
            Get
                Return list.Count
            End Get
            Set(ByVal value As Integer)
                ' Setting a smaller count removes no column here, unlike C1FlexGrid. Rows that
                ' already exist also keep their old number of cells, so a cell of such a row in an
                ' added column can be neither read nor written.
                While list.Count < value
                    list.Add(New Column(grid, list.Count))
                End While
                grid.Changed()
            End Set
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Column
            Get
                Return list(index)
            End Get
        End Property
    End Class

    Public Class RowCollection
        Private ReadOnly grid As C1FlexGrid

        Friend Sub New(ByVal grid As C1FlexGrid)
            Me.grid = grid
        End Sub

        Public Property Count As Integer
            Get
                Return grid.cells.Count
            End Get
            Set(ByVal value As Integer)
                While grid.cells.Count < value
                    grid.cells.Add(New Object(grid.Cols.Count - 1) {})
                End While
                RemoveRange(value, grid.cells.Count - value)
            End Set
        End Property

        Public Sub RemoveRange(ByVal first As Integer, ByVal count As Integer)
            grid.cells.RemoveRange(first, count)
            grid.Row = Math.Min(grid.Row, grid.cells.Count - 1)
            grid.Changed()
        End Sub
    End Class

    Public Class C1FlexGrid
        Inherits Control

        Friend ReadOnly cells As New List(Of Object())
        Private ReadOnly scroll As New VScrollBar With {.Dock = DockStyle.Right, .Minimum = 1}
        Private currentRow As Integer = -1
        Private redrawing As Boolean = True
        Public ReadOnly Property Cols As ColumnCollection
        Public ReadOnly Property Rows As RowCollection
        Public ReadOnly Property Styles As New CellStyleCollection
        Public Property AllowEditing As Boolean
        Public Property AllowSorting As AllowSortingEnum
        Public Property AutoResize As Boolean
        Public Property BorderStyle As Util.BaseControls.BorderStyleEnum
        Public Property HighLight As HighLightEnum
        Public Property KeyActionTab As KeyActionEnum
        Public Property SelectionMode As SelectionModeEnum
        Public Property ShowCursor As Boolean
        Public Property SupportInfo As String

        Public Sub New()
            Cols = New ColumnCollection(Me)
            Rows = New RowCollection(Me)
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            Controls.Add(scroll)
            AddHandler scroll.ValueChanged, Sub() Invalidate()
        End Sub

        ''' <summary>The value of a cell; row 0 holds the captions.</summary>
        Default Public Property Item(ByVal row As Integer, ByVal col As Integer) As Object
            Get
                Return cells(row)(col)
            End Get
            Set(ByVal value As Object)
                cells(row)(col) = value
                Changed()
            End Set
        End Property

        ''' <summary>Adds a row whose cells hold the values in order.</summary>
        Public Sub AddItem(ByVal values As Object())
            Dim row(Cols.Count - 1) As Object
            Array.Copy(values, row, Math.Min(values.Length, row.Length))
            cells.Add(row)
            If currentRow < 1 Then currentRow = 1
            Changed()
        End Sub

        ''' <summary>The current row; setting it scrolls it into view.</summary>
        Public Property Row As Integer
            Get
                Return currentRow
            End Get
            Set(ByVal value As Integer)
                currentRow = value
                If value >= 1 AndAlso (value < scroll.Value OrElse value >= scroll.Value + VisibleRows()) Then scroll.Value = Math.Min(value, scroll.Maximum)
                Changed()
            End Set
        End Property

        Public Property Redraw As Boolean
            Get
                Return redrawing
            End Get
            Set(ByVal value As Boolean)
                redrawing = value
                Changed()
            End Set
        End Property

        Private Function RowHeight() As Integer
            Return Font.Height + 2
        End Function

        Private Function VisibleRows() As Integer
            Return Math.Max(1, Height \ RowHeight() - 1)
        End Function

        Friend Sub Changed()
            scroll.Maximum = Math.Max(1, cells.Count - 1)
            scroll.LargeChange = VisibleRows()
            If redrawing Then Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            If Not redrawing Then Return
            e.Graphics.Clear(Styles.EmptyArea.BackColor)
            Dim y = 0
            Dim shown = New List(Of Integer) From {0}
            For r = scroll.Value To cells.Count - 1
                shown.Add(r)
            Next
            For Each r In shown
                If r >= cells.Count OrElse y > Height Then Exit For
                Dim x = 0
                ' Columns past the right edge are only clipped here; there is no horizontal scroll
                ' bar, as C1FlexGrid has.
                For c = 0 To Cols.Count - 1
                    Dim w = Cols(c).Width
                    If w <= 0 Then Continue For
                    Dim style = Styles.Normal
                    If r Mod 2 = 0 Then style = Styles.Alternate
                    If r = 0 OrElse c < Cols.Fixed Then style = Styles.Fixed
                    If r = currentRow Then style = Styles.Highlight
                    Dim box As New Rectangle(x, y, w, RowHeight())
                    Using back As New SolidBrush(style.BackColor), fore As New SolidBrush(style.ForeColor)
                        e.Graphics.FillRectangle(back, box)
                        e.Graphics.DrawString(CStr(cells(r)(c)), Font, fore, box)
                    End Using
                    e.Graphics.DrawRectangle(SystemPens.ControlDark, box)
                    x += w
                Next
                y += RowHeight()
            Next
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            Dim line = e.Y \ RowHeight()
            If line >= 1 AndAlso scroll.Value + line - 1 < cells.Count Then Row = scroll.Value + line - 1
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            scroll.Value = Math.Max(scroll.Minimum, Math.Min(scroll.Maximum, scroll.Value - Math.Sign(e.Delta) * 3))
            MyBase.OnMouseWheel(e)
        End Sub
    End Class

End Namespace

Namespace C1.Win.C1FlexGrid.Util.BaseControls

    Public Enum BorderStyleEnum
        None
    End Enum

End Namespace
