' Stand-in for C1.Win.C1FlexGrid.Classic.C1FlexGridClassic, the grid control: it holds its cells
' (row 0 is the header), draws them, and lets the user select rows with the mouse. Only the
' members that the program calls are here; properties that only the designer sets are plain.
Imports System.ComponentModel
Imports System.IO
Imports System.Text

Namespace C1.Win.C1FlexGrid
    Public Enum VisualStyle
        Custom = 0
        System = 1
        Office2007Blue = 2
        Office2010Blue = 5
    End Enum

    Public Enum TextAlignEnum
        LeftTop = 0
        LeftCenter = 1
        LeftBottom = 2
        CenterTop = 3
        CenterCenter = 4
        CenterBottom = 5
        RightTop = 6
        RightCenter = 7
        RightBottom = 8
        GeneralTop = 9
        GeneralCenter = 10
        GeneralBottom = 11
    End Enum

    Public Enum FileFormatEnum
        TextComma = 0
        TextTab = 1
    End Enum

    Public Enum AggregateEnum
        None = 0
        Sum = 2
    End Enum
End Namespace

Namespace C1.Win.C1FlexGrid.Classic
    Public Enum SelModeSettings
        flexSelectionFree = 0
        flexSelectionByRow = 1
        flexSelectionByColumn = 2
        flexSelectionListBox = 3
    End Enum

    Public Enum CellPropertySettings
        flexcpText = 0
        flexcpAlignment = 2
    End Enum

    Public Enum AlignmentSettings
        flexAlignLeftTop = 0
        flexAlignLeftCenter = 1
        flexAlignLeftBottom = 2
        flexAlignCenterTop = 3
        flexAlignCenterCenter = 4
        flexAlignCenterBottom = 5
        flexAlignRightTop = 6
        flexAlignRightCenter = 7
        flexAlignRightBottom = 8
        flexAlignGeneral = 9
    End Enum

    Public Enum EditableSettings
        flexEDNone = 0
        flexEDKbd = 1
        flexEDKbdMouse = 2
    End Enum

    Public Class C1FlexGridClassic
        Inherits Control
        Implements ISupportInitialize

        Private Class GridRow
            Public Cells As New List(Of Object)
            Public Align As New Dictionary(Of Integer, Object)
            Public Data As Object
            Public Selected As Boolean
        End Class

        Private ReadOnly mRows As New List(Of GridRow)
        Private ReadOnly mWidths As New List(Of Integer)
        Private ReadOnly mHidden As New List(Of Boolean)
        Private ReadOnly mColData As New List(Of Object)
        Private mCols As Integer = 2
        Private mRow As Integer = -1
        Private mTop As Integer = 1
        ''' <summary>
        ''' Only a vertical scroll bar is kept: columns beyond the control's width are cut off,
        ''' whereas the library's grid also scrolls sideways.
        ''' </summary>
        Private ReadOnly mScroll As New VScrollBar

        Public Sub New()
            DoubleBuffered = True
            BackColor = SystemColors.Window
            mScroll.Dock = DockStyle.Right
            AddHandler mScroll.ValueChanged, Sub() Invalidate()
            Controls.Add(mScroll)
            Cols = 2
            Rows = 1
        End Sub

        ' ---- Plain properties that the designer sets ----
        Public Property ColumnInfo As String
        ''' <summary>
        ''' Editable is only stored: no cell can be edited here, whereas the library's grid opens an
        ''' editor when editing is allowed.
        ''' </summary>
        Public Property Editable As EditableSettings
        Public Property ExtendLastCol As Boolean
        Public Property FixedCols As Integer = 1
        Public Property GridColorFixed As Color
        ''' <summary>
        ''' OutlineCol, TreeColor and the node pictures are only stored; no outline tree is drawn,
        ''' unlike the library's grid.
        ''' </summary>
        Public Property NodeClosedPicture As Image
        Public Property NodeOpenPicture As Image
        Public Property OutlineCol As Integer
        Public Property RowHeightMin As Integer = 20
        ''' <summary>
        ''' StyleInfo and ColumnInfo are kept as text and never parsed, so they change no column or
        ''' style, whereas the library applies what they describe.
        ''' </summary>
        Public Property StyleInfo As String
        Public Property TreeColor As Color
        ''' <summary>
        ''' VisualStyle is only stored; the cells are always painted in system colors, whereas the
        ''' library repaints with the chosen style.
        ''' </summary>
        Public Property VisualStyle As C1.Win.C1FlexGrid.VisualStyle
        Public Property SelectionMode As SelModeSettings
        ''' <summary>Column and row separators that AddItem and range text use; tab and CR when empty.</summary>
        Public Property ClipSeparators As String = ""

        Public Property Rows As Integer
            Get
                Return mRows.Count
            End Get
            Set(ByVal value As Integer)
                While mRows.Count > value
                    mRows.RemoveAt(mRows.Count - 1)
                End While
                While mRows.Count < value
                    mRows.Add(NewRow())
                End While
                If mRow >= value Then mRow = value - 1
                Invalidate()
            End Set
        End Property

        Public Property Cols As Integer
            Get
                Return mCols
            End Get
            Set(ByVal value As Integer)
                mCols = value
                For Each r In mRows
                    Resize(r.Cells, value, Nothing)
                Next
                Resize(mWidths, value, 80)
                Resize(mHidden, value, False)
                Resize(mColData, value, Nothing)
                Invalidate()
            End Set
        End Property

        Private Shared Sub Resize(Of T)(ByVal list As List(Of T), ByVal count As Integer, ByVal fill As T)
            If list.Count > count Then list.RemoveRange(count, list.Count - count)
            While list.Count < count
                list.Add(fill)
            End While
        End Sub

        Private Function NewRow() As GridRow
            Dim r As New GridRow
            Resize(r.Cells, mCols, Nothing)
            Return r
        End Function

        Default Public Property Item(ByVal row As Integer, ByVal col As Integer) As Object
            Get
                Return mRows(row).Cells(col)
            End Get
            Set(ByVal value As Object)
                mRows(row).Cells(col) = value
                Invalidate()
            End Set
        End Property

        Public Property RowData(ByVal row As Integer) As Object
            Get
                Return mRows(row).Data
            End Get
            Set(ByVal value As Object)
                mRows(row).Data = value
            End Set
        End Property

        Public Property ColData(ByVal col As Integer) As Object
            Get
                Return mColData(col)
            End Get
            Set(ByVal value As Object)
                mColData(col) = value
            End Set
        End Property

        Public Property ColWidth(ByVal col As Integer) As Integer
            Get
                Return mWidths(col)
            End Get
            Set(ByVal value As Integer)
                mWidths(col) = value
                Invalidate()
            End Set
        End Property

        Public Property ColHidden(ByVal col As Integer) As Boolean
            Get
                Return mHidden(col)
            End Get
            Set(ByVal value As Boolean)
                mHidden(col) = value
                Invalidate()
            End Set
        End Property

        ''' <summary>The row the user is on: the last one clicked, else the first row below the header.</summary>
        Public Property Row As Integer
            Get
                If mRow < 0 AndAlso mRows.Count > 1 Then Return 1
                Return mRow
            End Get
            Set(ByVal value As Integer)
                mRow = value
                Invalidate()
            End Set
        End Property

        Public Property IsSelected(ByVal row As Integer) As Boolean
            Get
                Return mRows(row).Selected
            End Get
            Set(ByVal value As Boolean)
                mRows(row).Selected = value
                Invalidate()
            End Set
        End Property

        Private ReadOnly Property ColSep As String
            Get
                Return If(ClipSeparators.Length > 0, ClipSeparators.Substring(0, 1), vbTab)
            End Get
        End Property

        Private ReadOnly Property RowSep As String
            Get
                Return If(ClipSeparators.Length > 1, ClipSeparators.Substring(1, 1), vbCr)
            End Get
        End Property

        ''' <summary>Adds a row below the last one, its cells split on the column separator.</summary>
        Public Sub AddItem(ByVal text As String)
            Dim r = NewRow()
            Dim parts = CStr(If(text, "")).Split(New String() {ColSep}, StringSplitOptions.None)
            For c = 0 To Math.Min(parts.Length, mCols) - 1
                r.Cells(c) = parts(c)
            Next
            mRows.Add(r)
            Invalidate()
        End Sub

        ''' <summary>Text of the range joined by the separators, or alignment of a cell; set fills the range.</summary>
        Public Property Cell(ByVal setting As CellPropertySettings, ByVal row1 As Integer, ByVal col1 As Integer,
                             Optional ByVal row2 As Integer = -1, Optional ByVal col2 As Integer = -1) As Object
            Get
                If setting = CellPropertySettings.flexcpAlignment Then
                    Dim a As Object = Nothing
                    mRows(row1).Align.TryGetValue(col1, a)
                    Return a
                End If
                If row2 < 0 Then row2 = row1
                If col2 < 0 Then col2 = col1
                Dim sb As New StringBuilder
                For r = row1 To row2
                    If r > row1 Then sb.Append(RowSep)
                    For c = col1 To col2
                        If c > col1 Then sb.Append(ColSep)
                        sb.Append(mRows(r).Cells(c))
                    Next
                Next
                Return sb.ToString()
            End Get
            Set(ByVal value As Object)
                If row2 < 0 Then row2 = row1
                If col2 < 0 Then col2 = col1
                For r = row1 To row2
                    For c = col1 To col2
                        If setting = CellPropertySettings.flexcpAlignment Then
                            ' Alignment is stored per cell but painting ignores it: OnPaint draws
                            ' every cell left-aligned, unlike the library, which draws text at its
                            ' alignment.
                            mRows(r).Align(c) = value
                        Else
                            mRows(r).Cells(c) = value
                        End If
                    Next
                Next
                Invalidate()
            End Set
        End Property

        ''' <summary>Adds up the numbers in the range; text that is no number counts as 0.</summary>
        Public Function Aggregate(ByVal func As C1.Win.C1FlexGrid.AggregateEnum, ByVal row1 As Integer, ByVal col1 As Integer,
                                  ByVal row2 As Integer, ByVal col2 As Integer) As Double
            ' func is ignored: every call returns the sum, whereas the library computes the
            ' aggregate it names.
            Dim total As Double = 0
            For r = row1 To row2
                For c = col1 To col2
                    Dim d As Double
                    If Double.TryParse(CStr(If(mRows(r).Cells(c), "")), d) Then total += d
                Next
            Next
            Return total
        End Function

        ''' <summary>Writes every row, header included, as comma-separated text.</summary>
        Public Sub SaveGrid(ByVal fileName As String, ByVal format As C1.Win.C1FlexGrid.FileFormatEnum)
            Dim sep = If(format = C1.Win.C1FlexGrid.FileFormatEnum.TextComma, ",", vbTab)
            Using w As New StreamWriter(fileName, False, Encoding.Default)
                For Each r In mRows
                    Dim cells As New List(Of String)
                    For Each v In r.Cells
                        Dim s = CStr(If(v, ""))
                        If s.Contains(sep) OrElse s.Contains("""") Then s = """" & s.Replace("""", """""") & """"
                        cells.Add(s)
                    Next
                    w.WriteLine(String.Join(sep, cells))
                Next
            End Using
        End Sub

        Public Sub AutoSize(ByVal col1 As Integer, Optional ByVal col2 As Integer = -1)
            If col2 < 0 Then col2 = col1
            For c = col1 To Math.Min(col2, mCols - 1)
                Dim w = 20
                For Each r In mRows
                    w = Math.Max(w, TextRenderer.MeasureText(CStr(If(r.Cells(c), "")), Font).Width + 8)
                Next
                mWidths(c) = w
            Next
            Invalidate()
        End Sub

        ' ---- Drawing and mouse selection ----
        Private ReadOnly Property RowHeight As Integer
            Get
                Return Math.Max(RowHeightMin, Font.Height + 6)
            End Get
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim visibleRows = Math.Max(1, Height \ RowHeight - 1)
            mScroll.Maximum = Math.Max(0, mRows.Count - 1)
            mScroll.LargeChange = visibleRows
            mTop = 1 + mScroll.Value
            Dim y = 0
            Dim rowList As New List(Of Integer)
            If mRows.Count > 0 Then rowList.Add(0)
            For r = mTop To mRows.Count - 1
                rowList.Add(r)
            Next
            For Each r In rowList
                Dim x = 0
                For c = 0 To mCols - 1
                    If mHidden(c) Then Continue For
                    Dim w = mWidths(c)
                    If ExtendLastCol AndAlso c = mCols - 1 Then w = Math.Max(w, Width - mScroll.Width - x)
                    Dim rect As New Rectangle(x, y, w, RowHeight)
                    Dim fixedCell = r = 0 OrElse c < FixedCols
                    Dim back = If(fixedCell, SystemColors.Control, If(mRows(r).Selected OrElse r = mRow, SystemColors.Highlight, BackColor))
                    Dim fore = If(Not fixedCell AndAlso (mRows(r).Selected OrElse r = mRow), SystemColors.HighlightText, ForeColor)
                    Using b As New SolidBrush(back)
                        e.Graphics.FillRectangle(b, rect)
                    End Using
                    ' Grid lines use the system dark control color; GridColorFixed is never read,
                    ' unlike the library, which draws fixed-cell lines in that color.
                    e.Graphics.DrawRectangle(SystemPens.ControlDark, rect)
                    TextRenderer.DrawText(e.Graphics, CStr(If(mRows(r).Cells(c), "")), Font, rect, fore,
                                          TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis)
                    x += w
                Next
                y += RowHeight
                If y > Height Then Exit For
            Next
        End Sub

        ''' <summary>
        ''' Rows are chosen with the mouse only; arrow keys do not move the row here, unlike the
        ''' library's grid.
        ''' </summary>
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            Dim slot = e.Y \ RowHeight
            If slot < 1 Then Return
            Dim r = mTop + slot - 1
            If r >= mRows.Count Then Return
            If SelectionMode = SelModeSettings.flexSelectionListBox AndAlso (ModifierKeys And Keys.Control) = Keys.Control Then
                mRows(r).Selected = Not mRows(r).Selected
            ElseIf SelectionMode = SelModeSettings.flexSelectionListBox AndAlso (ModifierKeys And Keys.Shift) = Keys.Shift AndAlso mRow > 0 Then
                For i = Math.Min(mRow, r) To Math.Max(mRow, r)
                    mRows(i).Selected = True
                Next
            Else
                For Each x In mRows
                    x.Selected = False
                Next
                mRows(r).Selected = True
            End If
            mRow = r
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            mScroll.Value = Math.Max(0, Math.Min(mScroll.Maximum, mScroll.Value - Math.Sign(e.Delta) * 3))
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
