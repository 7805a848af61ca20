' Stand-in for FarPoint Spread for Windows Forms, written for SoldaBex: the sheet model. It works
' without a window and from any thread; an FpSpread that shows the sheet is told of each change.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Globalization
Imports System.Windows.Forms
Imports FarPoint.Win.Spread.CellType

Namespace FarPoint.Win.Spread

    ' Also the base of the stored cell, row and column data: the Friend fields are their style.
    Public Class StyleInfo
        Public Property Font As Font
        Public Property NoteIndicatorColor As Color
        Public Property Parent As String
        Public Property VisualStyles As Global.FarPoint.Win.VisualStyles
        Friend Back, Fore As Color
        Friend HAlign As CellHorizontalAlignment
        Friend VAlign As CellVerticalAlignment
        Friend Locked As Boolean?
        Friend Type As BaseCellType
    End Class

    Friend Class CellData
        Inherits StyleInfo
        Friend Value As Object, Formula, Note As String, CanFocus As Boolean = True, RowSpan, ColSpan As Integer, Down As Boolean
    End Class

    ' A row (with its cells, by column) or a column; Size -1 is the default height or width.
    Friend Class LineData
        Inherits StyleInfo
        Friend Size As Single = -1, Label As String, Visible As Boolean = True, Head As New StyleInfo
        Friend ReadOnly Cells As New Dictionary(Of Integer, CellData)
    End Class

    Public Class SheetView
        Implements ISupportInitialize
        Friend ReadOnly Lock As New Object
        Friend ReadOnly RowList As New List(Of LineData), ColList As New List(Of LineData)
        Friend RowHead As New LineData, HeadHeight As Single = -1, Def As New StyleInfo
        Friend AR, AC As Integer, Sel As CellRange
        Friend Owner As FpSpread

        Public ReadOnly Property Cells As New Cells(Me)
        Public ReadOnly Property Rows As New Rows(Me, 0)
        Public ReadOnly Property Columns As New Columns(Me, 0)
        Public ReadOnly Property ColumnHeader As New SheetHeader(Me, 1)
        Public ReadOnly Property RowHeader As New SheetHeader(Me, 2)
        Public ReadOnly Property ColumnFooter As New SheetHeader(Me, 3)
        Public ReadOnly Property Models As New SheetModels(Me)
        Public ReadOnly Property SheetCornerStyle As New StyleInfo
        Public ReadOnly Property ColumnFooterSheetCornerStyle As New StyleInfo
        Public Property SheetName As String
        Public Property ReferenceStyle As Model.ReferenceStyle
        Public Property ActiveSkin As SheetSkin
        Public Property AutoUpdateNotes As Boolean
        Public Property ColumnHeaderRowCount As Integer = 1
        Public Property ZoomFactor As Single = 1
        Public Property FrozenRowCount As Integer
        Public Property FrozenColumnCount As Integer
        Public Property HorizontalGridLine As GridLine
        Public Property VerticalGridLine As GridLine

        Public Sub New()
            Reset()
        End Sub

        ' A new or reset sheet has 500 rows and 500 columns.
        Public Sub Reset()
            SyncLock Lock
                RowList.Clear() : ColList.Clear()
                Fill(RowList, 500) : Fill(ColList, 500)
                RowHead = New LineData : HeadHeight = -1 : Def = New StyleInfo : AR = 0 : AC = 0 : Sel = Nothing
            End SyncLock
            Touch(7)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ' what: 1 = contents, 2 = rows, columns or headers, 4 = selection.
        Friend Sub Touch(what As Integer)
            Owner?.Changed(Me, what)
        End Sub

        Private Shared Sub Fill(l As List(Of LineData), n As Integer, Optional at As Integer = -1)
            l.InsertRange(If(at < 0, l.Count, at), Enumerable.Range(0, Math.Max(n, 0)).Select(Function(i) New LineData))
        End Sub

        Friend Function Line(l As List(Of LineData), i As Integer) As LineData
            SyncLock Lock
                Return If(i >= 0 AndAlso i < l.Count, l(i), Nothing)
            End SyncLock
        End Function

        ' The stored cell, or Nothing; create makes one for a cell inside the sheet.
        Friend Function Data(r As Integer, c As Integer, Optional create As Boolean = False) As CellData
            SyncLock Lock
                If r < 0 OrElse r >= RowList.Count OrElse c < 0 OrElse c >= ColList.Count Then Return Nothing
                Dim d As CellData = Nothing
                If Not RowList(r).Cells.TryGetValue(c, d) AndAlso create Then
                    d = New CellData
                    RowList(r).Cells(c) = d
                End If
                Return d
            End SyncLock
        End Function

        ' The styles that apply to a cell, strongest first: cell, row, column, sheet default.
        Friend Function Chain(r As Integer, c As Integer) As List(Of StyleInfo)
            Dim l As New List(Of StyleInfo)
            For Each s As StyleInfo In {Data(r, c), Line(RowList, r), Line(ColList, c), Def}
                If s IsNot Nothing Then l.Add(s)
            Next
            Return l
        End Function

        Friend Function CellLocked(r As Integer, c As Integer) As Boolean
            Return Chain(r, c).Select(Function(s) s.Locked).FirstOrDefault(Function(x) x.HasValue).GetValueOrDefault()
        End Function

        Public Property RowCount As Integer
            Get
                Return RowList.Count
            End Get
            Set(v As Integer)
                SetCount(RowList, v)
            End Set
        End Property

        ' Cells beyond a lowered column count are dropped.
        Public Property ColumnCount As Integer
            Get
                Return ColList.Count
            End Get
            Set(v As Integer)
                SyncLock Lock
                    For Each r In RowList
                        For Each k In r.Cells.Keys.Where(Function(x) x >= v).ToList()
                            r.Cells.Remove(k)
                        Next
                    Next
                End SyncLock
                SetCount(ColList, v)
            End Set
        End Property

        Private Sub SetCount(l As List(Of LineData), n As Integer)
            SyncLock Lock
                If n < l.Count Then l.RemoveRange(Math.Max(n, 0), l.Count - Math.Max(n, 0)) Else Fill(l, n - l.Count)
            End SyncLock
            Touch(3)
        End Sub

        ' Inserts count rows before row; later rows move down with their cells and settings.
        Public Sub AddRows(row As Integer, count As Integer)
            SyncLock Lock
                Fill(RowList, count, Math.Min(Math.Max(row, 0), RowList.Count))
            End SyncLock
            Touch(3)
        End Sub

        Public Sub RemoveRows(row As Integer, count As Integer)
            SyncLock Lock
                If row < 0 OrElse row >= RowList.Count Then Return
                RowList.RemoveRange(row, Math.Min(count, RowList.Count - row))
            End SyncLock
            Touch(3)
        End Sub

        Public Function GetText(row As Integer, column As Integer) As String
            Dim d = Data(row, column)
            ' The text comes from Convert.ToString of the stored value with invariant culture, so
            ' no cell type's format is applied, whereas Spread returns the text as formatted by
            ' the cell's type.
            Return If(d Is Nothing OrElse d.Value Is Nothing, "", Convert.ToString(d.Value, CultureInfo.InvariantCulture))
        End Function

        ' A check box cell reads the text as its Boolean value; other cells keep the text.
        Public Sub SetText(row As Integer, column As Integer, text As String)
            Dim d = Data(row, column, True)
            If d Is Nothing Then Return
            Dim ck = TryCast(GetCellType(row, column), CheckBoxCellType)
            d.Formula = Nothing
            ' Only a check box cell parses the text here; every other cell type stores the string
            ' itself as Value, whereas in Spread each cell type's formatter parses the text, so a
            ' number cell there holds a number rather than a string.
            d.Value = If(ck Is Nothing, CObj(text), ck.Parse(text))
            Touch(1)
        End Sub

        ' The formula is worked out at once by ClosedXML; the cell then holds the result as text.
        Friend Sub SetFormula(row As Integer, column As Integer, formula As String)
            Dim d = Data(row, column, True)
            If d Is Nothing Then Return
            d.Formula = formula
            ' The result is computed once, when the formula is set, and is never recalculated when
            ' other cells change, whereas Spread's calculation engine keeps formula cells up to
            ' date.
            d.Value = If(String.IsNullOrEmpty(formula), Nothing, Calculate(formula))
            Touch(1)
        End Sub

        Friend Shared Function Calculate(formula As String) As String
            Try
                Dim v = ClosedXML.Excel.XLWorkbook.EvaluateExpr(formula.TrimStart("="c))
                If TypeOf v Is Boolean Then Return If(CBool(v), "TRUE", "FALSE")
                Return Convert.ToString(v, CultureInfo.InvariantCulture)
            Catch ex As Exception
                Return "Error: " & ex.Message
            End Try
        End Function

        Public Function GetCellType(row As Integer, column As Integer) As BaseCellType
            Return If(Chain(row, column).Select(Function(s) s.Type).FirstOrDefault(Function(t) t IsNot Nothing), GeneralCellType.Instance)
        End Function

        ' Row and column -1 address the sheet's default style.
        Public Function GetStyleInfo(row As Integer, column As Integer) As StyleInfo
            Return If(row < 0 AndAlso column < 0, Def, Data(row, column, True))
        End Function

        Public Sub SetStyleInfo(row As Integer, column As Integer, style As StyleInfo)
            ' For a single cell, only the style's Font is copied, and its colors, alignment, lock
            ' and cell type are ignored, whereas Spread applies the whole StyleInfo to the cell.
            If row < 0 AndAlso column < 0 Then Def = style Else Cells(row, column).Font = style.Font
            Touch(3)
        End Sub

        ' dataOnly keeps the cells' types and styles and drops only their contents.
        Public Sub ClearRange(row As Integer, column As Integer, rowCount As Integer, columnCount As Integer, dataOnly As Boolean)
            SyncLock Lock
                For r = Math.Max(row, 0) To Math.Min(row + rowCount, RowList.Count) - 1
                    For c = column To column + columnCount - 1
                        Dim d As CellData = Nothing
                        If Not dataOnly Then
                            RowList(r).Cells.Remove(c)
                        ElseIf RowList(r).Cells.TryGetValue(c, d) Then
                            d.Value = Nothing : d.Formula = Nothing
                        End If
                    Next
                Next
            End SyncLock
            Touch(1)
        End Sub

        Public Sub AddSpanCell(row As Integer, column As Integer, rowCount As Integer, columnCount As Integer)
            Dim d = Data(row, column, True)
            If d Is Nothing Then Return
            d.RowSpan = rowCount : d.ColSpan = columnCount
            Touch(1)
        End Sub

        Public Function GetColumnWidth(column As Integer) As Single
            Dim l = Line(ColList, column)
            Return If(l Is Nothing OrElse l.Size < 0, 60, l.Size)
        End Function

        Public Sub SetColumnWidth(column As Integer, width As Single)
            Columns(column).Width = width
        End Sub

        ' The active cell is -1, -1 on a sheet without rows or columns.
        Public Property ActiveRowIndex As Integer
            Get
                Return If(RowCount = 0 OrElse ColumnCount = 0, -1, Math.Min(AR, RowCount - 1))
            End Get
            Set(v As Integer)
                AR = v
                Touch(1)
            End Set
        End Property

        ''' <summary>
        ''' This property is read-only in this stub, whereas in Spread it can also be set; here only
        ''' SetActiveCell changes the column.
        ''' </summary>
        Public ReadOnly Property ActiveColumnIndex As Integer
            Get
                Return If(RowCount = 0 OrElse ColumnCount = 0, -1, Math.Min(AC, ColumnCount - 1))
            End Get
        End Property

        Public ReadOnly Property ActiveCell As Cell
            Get
                Dim r = ActiveRowIndex, c = ActiveColumnIndex
                Return If(r < 0 OrElse c < 0, Nothing, Cells(r, c))
            End Get
        End Property

        Public ReadOnly Property ActiveRow As Row
            Get
                Return Rows(ActiveRowIndex)
            End Get
        End Property

        Public Sub SetActiveCell(row As Integer, column As Integer)
            AR = row : AC = column
            Touch(1)
        End Sub

        ' Without a selection the active cell counts as the selected block.
        Friend ReadOnly Property Block As CellRange
            Get
                Return If(Sel, New CellRange(ActiveRowIndex, ActiveColumnIndex, 1, 1))
            End Get
        End Property

        Public Sub ClearSelection()
            Sel = Nothing
            Touch(5)
        End Sub

        Public Function IsSelected(row As Integer, column As Integer) As Boolean
            Dim s = Sel
            If s Is Nothing OrElse row < s.Row OrElse row >= s.Row + s.RowCount Then Return False
            If column < 0 Then Return s.Column <= 0 AndAlso s.Column + s.ColumnCount >= ColumnCount
            Return column >= s.Column AndAlso column < s.Column + s.ColumnCount
        End Function

        ' The clipboard holds tab-separated text, one line per row.
        Public Sub ClipboardCopy(range As CellRange, options As ClipboardCopyOptions)
            ' The options argument is ignored, so every copy writes plain tab-separated text. In
            ' Spread, ClipboardCopyOptions choose what is copied.
            Dim sb As New System.Text.StringBuilder
            For i = range.Row To range.Row + range.RowCount - 1
                Dim r = i
                sb.Append(String.Join(vbTab, Enumerable.Range(range.Column, range.ColumnCount).Select(Function(c) GetText(r, c)))).Append(vbCrLf)
            Next
            Try
                Clipboard.SetText(sb.ToString())
            Catch ex As Exception
            End Try
        End Sub

        Public Sub ClipboardCut(options As ClipboardCopyOptions)
            Dim b = Block
            ClipboardCopy(b, options)
            For r = b.Row To b.Row + b.RowCount - 1
                For c = b.Column To b.Column + b.ColumnCount - 1
                    If Not CellLocked(r, c) AndAlso Data(r, c) IsNot Nothing Then SetText(r, c, Nothing)
                Next
            Next
        End Sub

        Public Sub ClipboardPaste(options As ClipboardPasteOptions, data As IDataObject)
            Paste(data)
        End Sub

        ' Pastes at the active cell, skipping locked cells; the pasted block becomes the selection
        ' (also where it reaches past the sheet) and is returned, or Nothing without text.
        Friend Function Paste(data As IDataObject) As CellRange
            Dim t = TryCast(data?.GetData(DataFormats.UnicodeText), String)
            If String.IsNullOrEmpty(t) Then t = TryCast(data?.GetData(DataFormats.Text), String)
            If String.IsNullOrEmpty(t) Then Return Nothing
            Dim lines = t.Replace(vbCrLf, vbLf).TrimEnd(ChrW(10)).Split(ChrW(10))
            Dim r0 = Math.Max(ActiveRowIndex, 0), c0 = Math.Max(ActiveColumnIndex, 0), w = 0
            For i = 0 To lines.Length - 1
                Dim f = lines(i).Split(ChrW(9))
                w = Math.Max(w, f.Length)
                For j = 0 To f.Length - 1
                    If Not CellLocked(r0 + i, c0 + j) Then SetText(r0 + i, c0 + j, f(j))
                Next
            Next
            Sel = New CellRange(r0, c0, lines.Length, w)
            Touch(5)
            Return Sel
        End Function
    End Class

    Public Class SheetModels
        Implements Model.ISheetSelectionModel
        Private ReadOnly S As SheetView

        Friend Sub New(sheet As SheetView)
            S = sheet
        End Sub

        Public ReadOnly Property Selection As Model.ISheetSelectionModel
            Get
                Return Me
            End Get
        End Property

        Private ReadOnly Property AnchorRow As Integer Implements Model.ISheetSelectionModel.AnchorRow
            Get
                Return S.Block.Row
            End Get
        End Property

        Private ReadOnly Property AnchorColumn As Integer Implements Model.ISheetSelectionModel.AnchorColumn
            Get
                Return S.Block.Column
            End Get
        End Property

        Private ReadOnly Property LeadRow As Integer Implements Model.ISheetSelectionModel.LeadRow
            Get
                Dim b = S.Block
                Return b.Row + b.RowCount - 1
            End Get
        End Property

        Private ReadOnly Property LeadColumn As Integer Implements Model.ISheetSelectionModel.LeadColumn
            Get
                Dim b = S.Block
                Return b.Column + b.ColumnCount - 1
            End Get
        End Property

        Private Function IsSelected(row As Integer, column As Integer) As Boolean Implements Model.ISheetSelectionModel.IsSelected
            Return S.IsSelected(row, column)
        End Function
    End Class

    ' kind: 1 column header, 2 row header, 3 column footer (kept only as settings).
    Public Class SheetHeader
        Private ReadOnly S As SheetView

        Friend Sub New(sheet As SheetView, kind As Integer)
            S = sheet
            Rows = New Rows(sheet, kind)
            Columns = New Columns(sheet, kind)
        End Sub

        Public ReadOnly Property Rows As Rows
        Public ReadOnly Property Columns As Columns
        Public ReadOnly Property DefaultStyle As New StyleInfo

        Private _Visible As Boolean = True
        Public Property Visible As Boolean
            Get
                Return _Visible
            End Get
            Set(v As Boolean)
                _Visible = v
                S.Touch(2)
            End Set
        End Property
    End Class

    Public Class Cells
        Private ReadOnly S As SheetView

        Friend Sub New(sheet As SheetView)
            S = sheet
        End Sub

        Default Public ReadOnly Property Item(row As Integer, column As Integer) As Cell
            Get
                Return New Cell(S, row, column, row, column)
            End Get
        End Property

        Default Public ReadOnly Property Item(row As Integer, column As Integer, row2 As Integer, column2 As Integer) As Cell
            Get
                Return New Cell(S, row, column, row2, column2)
            End Get
        End Property
    End Class

    ' A cell or a block of cells (ends included). Setting writes every cell of the block; getting
    ' reads the first.
    Public Class Cell
        Private ReadOnly S As SheetView, R1, C1, R2, C2 As Integer

        Friend Sub New(sheet As SheetView, row As Integer, column As Integer, row2 As Integer, column2 As Integer)
            S = sheet : R1 = row : C1 = column : R2 = row2 : C2 = column2
        End Sub

        Private Sub Apply(f As Action(Of Integer, Integer))
            For r = R1 To R2
                For c = C1 To C2
                    f(r, c)
                Next
            Next
        End Sub

        Private Sub Store(f As Action(Of CellData))
            Apply(Sub(r, c)
                      Dim d = S.Data(r, c, True)
                      If d IsNot Nothing Then f(d)
                  End Sub)
            S.Touch(1)
        End Sub

        Private Function Own() As CellData
            Return If(S.Data(R1, C1), New CellData)
        End Function

        Public ReadOnly Property Row As Row
            Get
                Return S.Rows(R1)
            End Get
        End Property

        Public ReadOnly Property Column As Column
            Get
                Return S.Columns(C1)
            End Get
        End Property

        Public Property Value As Object
            Get
                Return Own().Value
            End Get
            Set(v As Object)
                Store(Sub(d)
                          d.Value = v : d.Formula = Nothing
                      End Sub)
            End Set
        End Property

        Public Property Text As String
            Get
                Return S.GetText(R1, C1)
            End Get
            Set(v As String)
                Apply(Sub(r, c) S.SetText(r, c, v))
            End Set
        End Property

        Public WriteOnly Property Formula As String
            Set(v As String)
                Apply(Sub(r, c) S.SetFormula(r, c, v))
            End Set
        End Property

        ' The cell's own type, else its row's or column's; the same instance that was set.
        Public Property CellType As BaseCellType
            Get
                Return S.Chain(R1, C1).Select(Function(x) x.Type).FirstOrDefault(Function(t) t IsNot Nothing)
            End Get
            Set(v As BaseCellType)
                Store(Sub(d) d.Type = v)
            End Set
        End Property

        ' Color.Empty until set.
        Public Property BackColor As Color
            Get
                Return Own().Back
            End Get
            Set(v As Color)
                Store(Sub(d) d.Back = v)
            End Set
        End Property

        Public WriteOnly Property ForeColor As Color
            Set(v As Color)
                Store(Sub(d) d.Fore = v)
            End Set
        End Property

        Public WriteOnly Property Font As Font
            Set(v As Font)
                Store(Sub(d) d.Font = v)
            End Set
        End Property

        Public WriteOnly Property HorizontalAlignment As CellHorizontalAlignment
            Set(v As CellHorizontalAlignment)
                Store(Sub(d) d.HAlign = v)
            End Set
        End Property

        Public WriteOnly Property VerticalAlignment As CellVerticalAlignment
            Set(v As CellVerticalAlignment)
                Store(Sub(d) d.VAlign = v)
            End Set
        End Property

        ' Locked cells cannot be edited, typed over, pasted into or clicked.
        Public Property Locked As Boolean
            Get
                Return S.CellLocked(R1, C1)
            End Get
            Set(v As Boolean)
                Store(Sub(d) d.Locked = v)
            End Set
        End Property

        Public Property CanFocus As Boolean
            Get
                Return Own().CanFocus
            End Get
            Set(v As Boolean)
                Store(Sub(d) d.CanFocus = v)
            End Set
        End Property

        Public WriteOnly Property Note As String
            Set(v As String)
                Store(Sub(d) d.Note = v)
            End Set
        End Property

        ' 1 for a cell that is no span's anchor.
        Public Property ColumnSpan As Integer
            Get
                Return Math.Max(Own().ColSpan, 1)
            End Get
            Set(v As Integer)
                Store(Sub(d) d.ColSpan = v)
            End Set
        End Property
    End Class

    ' kind: 0 sheet rows, 1 column header rows, 2 row header (the sheet rows' headers), 3 footer.
    Public Class Rows
        Private ReadOnly S As SheetView, K As Integer

        Friend Sub New(sheet As SheetView, kind As Integer)
            S = sheet : K = kind
        End Sub

        ''' <summary>
        ''' This Row has no sheet, so Apply returns at once and Height, BackColor, Font and Label
        ''' set through Default are silently dropped; GetPreferredHeight on it would fail on the
        ''' missing sheet. In Spread, Rows.Default sets the defaults for every row of the sheet.
        ''' </summary>
        Public ReadOnly Property [Default] As New Row(Nothing, 3, -1, -1)

        Default Public ReadOnly Property Item(row As Integer) As Row
            Get
                Return New Row(S, K, row, row)
            End Get
        End Property

        Default Public ReadOnly Property Item(row As Integer, row2 As Integer) As Row
            Get
                Return New Row(S, K, row, row2)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return If(K = 1, 1, S.RowCount)
            End Get
        End Property
    End Class

    ' A row or a block of rows (ends included).
    Public Class Row
        Private ReadOnly S As SheetView, K, R2 As Integer
        Public ReadOnly Property Index As Integer
        Public Property VisualStyles As Global.FarPoint.Win.VisualStyles

        Friend Sub New(sheet As SheetView, kind As Integer, row As Integer, row2 As Integer)
            S = sheet : K = kind : Index = row : R2 = row2
        End Sub

        Private Sub Apply(f As Action(Of LineData, StyleInfo))
            If S Is Nothing OrElse K Mod 2 = 1 Then Return
            For r = Index To R2
                Dim l = S.Line(S.RowList, r)
                If l IsNot Nothing Then f(l, If(K = 2, l.Head, l))
            Next
            S.Touch(3)
        End Sub

        ' 0 hides the row; on a column header row it is the header's height.
        Public WriteOnly Property Height As Single
            Set(v As Single)
                If K = 1 Then S.HeadHeight = v : S.Touch(2)
                Apply(Sub(l, st) l.Size = v)
            End Set
        End Property

        Public Property BackColor As Color
            Get
                Dim l = If(S Is Nothing OrElse K <> 0, Nothing, S.Line(S.RowList, Index))
                Return If(l Is Nothing, Color.Empty, l.Back)
            End Get
            Set(v As Color)
                Apply(Sub(l, st) st.Back = v)
            End Set
        End Property

        Public WriteOnly Property Font As Font
            Set(v As Font)
                Apply(Sub(l, st) st.Font = v)
            End Set
        End Property

        Public WriteOnly Property Label As String
            Set(v As String)
                Apply(Sub(l, st) l.Label = v)
            End Set
        End Property

        ' The tallest font of the row plus a margin.
        Public Function GetPreferredHeight() As Single
            Dim h = If(S.Def.Font, Control.DefaultFont).Height
            Dim l = S.Line(S.RowList, Index)
            If l IsNot Nothing Then
                SyncLock S.Lock
                    h = l.Cells.Values.Select(Function(d) d.Font).Concat({l.Font}).Where(Function(f) f IsNot Nothing).Select(Function(f) f.Height).Concat({h}).Max()
                End SyncLock
            End If
            Return h + 6
        End Function

        ' Inserts a row before this one.
        Public Sub Add()
            S.AddRows(Index, 1)
        End Sub

        Public Sub Remove()
            S.RemoveRows(Index, R2 - Index + 1)
        End Sub
    End Class

    ' kind: 0 sheet columns, 1 column header (the sheet columns' headers), 2 row header, 3 footer.
    Public Class Columns
        Private ReadOnly S As SheetView, K As Integer

        Friend Sub New(sheet As SheetView, kind As Integer)
            S = sheet : K = kind
        End Sub

        ''' <summary>
        ''' This Column has no sheet, so every setting made through Default is silently dropped,
        ''' whereas in Spread, Columns.Default sets the defaults for every column of the sheet.
        ''' </summary>
        Public ReadOnly Property [Default] As New Column(Nothing, 3, -1)

        Default Public ReadOnly Property Item(column As Integer) As Column
            Get
                Return New Column(S, K, column)
            End Get
        End Property

        Public Property Count As Integer
            Get
                Return If(K = 2, 1, S.ColumnCount)
            End Get
            Set(v As Integer)
                If K < 2 Then S.ColumnCount = v
            End Set
        End Property
    End Class

    Public Class Column
        Private ReadOnly S As SheetView, K As Integer
        Public ReadOnly Property Index As Integer
        Public Property VisualStyles As Global.FarPoint.Win.VisualStyles

        Friend Sub New(sheet As SheetView, kind As Integer, column As Integer)
            S = sheet : K = kind : Index = column
        End Sub

        Private Sub Apply(f As Action(Of LineData, StyleInfo))
            If S Is Nothing OrElse K = 3 Then Return
            Dim l = If(K = 2, S.RowHead, S.Line(S.ColList, Index))
            If l Is Nothing Then Return
            f(l, If(K = 1, l.Head, l))
            S.Touch(3)
        End Sub

        ' 0 hides the column.
        Public WriteOnly Property Width As Single
            Set(v As Single)
                Apply(Sub(l, st) l.Size = v)
            End Set
        End Property

        Public WriteOnly Property Label As String
            Set(v As String)
                Apply(Sub(l, st) l.Label = v)
            End Set
        End Property

        Public WriteOnly Property Visible As Boolean
            Set(v As Boolean)
                Apply(Sub(l, st) l.Visible = v)
            End Set
        End Property

        Public WriteOnly Property BackColor As Color
            Set(v As Color)
                Apply(Sub(l, st) st.Back = v)
            End Set
        End Property

        Public WriteOnly Property ForeColor As Color
            Set(v As Color)
                Apply(Sub(l, st) st.Fore = v)
            End Set
        End Property

        Public WriteOnly Property Font As Font
            Set(v As Font)
                Apply(Sub(l, st) st.Font = v)
            End Set
        End Property

        Public WriteOnly Property HorizontalAlignment As CellHorizontalAlignment
            Set(v As CellHorizontalAlignment)
                Apply(Sub(l, st) st.HAlign = v)
            End Set
        End Property

        Public WriteOnly Property VerticalAlignment As CellVerticalAlignment
            Set(v As CellVerticalAlignment)
                Apply(Sub(l, st) st.VAlign = v)
            End Set
        End Property

        ' Defaults for the column's cells.
        Public WriteOnly Property Locked As Boolean
            Set(v As Boolean)
                Apply(Sub(l, st) st.Locked = v)
            End Set
        End Property

        Public WriteOnly Property CellType As BaseCellType
            Set(v As BaseCellType)
                Apply(Sub(l, st) st.Type = v)
            End Set
        End Property
    End Class

End Namespace
