' Stand-in for FarPoint Spread for Windows Forms, written for SoldaBex: the control. It shows the
' active sheet in a DataGridView in virtual mode and raises the spread's events from what the user
' does there. Changes to the model, from any thread, are gathered and shown on the UI thread.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Globalization
Imports System.Windows.Forms
Imports FarPoint.Win.Spread.CellType

Namespace FarPoint.Win.Spread

    ' A plain Control that accepts a transparent BackColor: under Mono a DataGridView inside a
    ' UserControl leaves nothing focused when an edit ends because focus went elsewhere.
    Public Class FpSpread
        Inherits Control
        Implements ISupportInitialize

        Public Event CellClick As EventHandler(Of CellClickEventArgs)
        Public Event ButtonClicked As EventHandler(Of EditorNotifyEventArgs)
        Public Event EditChange As EventHandler(Of EditorNotifyEventArgs)
        Public Event ComboCloseUp As EventHandler(Of EditorNotifyEventArgs)
        Public Event EditModeOff As EventHandler
        Public Event LeaveCell As EventHandler(Of LeaveCellEventArgs)
        Public Event DialogKey As EventHandler(Of DialogKeyEventArgs)
        Public Event TextTipFetch As EventHandler(Of TextTipFetchEventArgs)
        Public Event ClipboardPasted As EventHandler(Of ClipboardPastedEventArgs)
        Public Event DragFillBlockCompleted As EventHandler(Of DragFillBlockCompletedEventArgs)
        Public Event RowDragMoveCompleted As EventHandler(Of DragMoveCompletedEventArgs)

        Public ReadOnly Property Sheets As SheetViewCollection
        Public ReadOnly Property HorizontalScrollBar As New FpScrollBar
        Public ReadOnly Property VerticalScrollBar As New FpScrollBar
        Public Property HorizontalScrollBarPolicy As ScrollBarPolicy
        Public Property VerticalScrollBarPolicy As ScrollBarPolicy
        Public Property ScrollBarTrackPolicy As ScrollBarTrackPolicy
        Public Property Skin As SpreadSkin
        Public Property TextTipPolicy As TextTipPolicy
        Public Property VisualStyles As Global.FarPoint.Win.VisualStyles
        Public Property AllowDragFill As Boolean
        Public Property AllowRowMove As Boolean
        Public Property AllowRowMoveMultiple As Boolean
        ' Painted over the active cell while the spread has focus.
        Public Property FocusRenderer As IFocusIndicatorRenderer

        Private WithEvents G As SheetGrid
        Private ReadOnly Tip As New ToolTip, Maps As New Dictionary(Of InputMapMode, InputMap), Book As New Workbook, Gate As New Object
        Private Pending As Integer, Posted, Busy, Editing, NoOff, InFocus, Inside As Boolean
        Private Editor As TextBox, ER, EC As Integer, EOrig, ELast As String

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            Sheets = New SheetViewCollection(Me)
            G = New SheetGrid(Me) With {.Dock = DockStyle.Fill}
            Controls.Add(G)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>
        ''' In this stub the active sheet is always the first one in Sheets, or Nothing when there
        ''' are none. In FarPoint Spread, ActiveSheetIndex chooses which sheet is active.
        ''' </summary>
        Public ReadOnly Property ActiveSheet As SheetView
            Get
                Return If(Sheets.Count > 0, Sheets(0), Nothing)
            End Get
        End Property

        Public Function GetInputMap(mode As InputMapMode) As InputMap
            ' In this stub an input map starts empty on its first request. FarPoint Spread's input
            ' maps come with the default key bindings already in them.
            If Not Maps.ContainsKey(mode) Then Maps(mode) = New InputMap
            Return Maps(mode)
        End Function

        Public Function GetRootWorkbook() As Workbook
            Return Book
        End Function

        ' The model tells of a change (see SheetView.Touch); one update of the view is queued.
        Friend Sub Changed(sheet As SheetView, what As Integer)
            If sheet IsNot ActiveSheet Then Return
            SyncLock Gate
                Pending = Pending Or what
                If Posted OrElse Not IsHandleCreated Then Return
                Posted = True
            End SyncLock
            Later(AddressOf Sync)
        End Sub

        Private Sub Later(a As Action)
            Try
                If IsHandleCreated Then BeginInvoke(a)
            Catch ex As InvalidOperationException
            End Try
        End Sub

        ' Runs a on the UI thread once the view shows the model.
        Private Sub OnUI(a As Action)
            If InvokeRequired Then
                Later(a)
            ElseIf IsHandleCreated Then
                Sync()
                a()
            End If
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            SyncLock Gate
                Posted = False
            End SyncLock
            Changed(ActiveSheet, 7)
        End Sub

        Public Overrides Sub Refresh()
            If IsHandleCreated AndAlso Not InvokeRequired Then Sync()
            MyBase.Refresh()
        End Sub

        Private Sub Sync()
            Dim what As Integer
            SyncLock Gate
                what = Pending : Pending = 0 : Posted = False
            End SyncLock
            Dim s = ActiveSheet
            Busy = True
            Try
                If (what And 2) <> 0 Then Arrange(s)
                If s IsNot Nothing Then Place(s, (what And 4) <> 0)
                G.Invalidate()
            Catch ex As Exception
                ' The grid refused a setting (e.g. a hidden current cell); the next change tries again.
            Finally
                Busy = False
            End Try
        End Sub

        ' Rows, columns, sizes and headers.
        Private Sub Arrange(s As SheetView)
            Dim nr = If(s Is Nothing, 0, s.RowCount), nc = If(s Is Nothing, 0, s.ColumnCount)
            If G.IsCurrentCellInEditMode AndAlso (nr <> G.RowCount OrElse nc <> G.ColumnCount) Then G.EndEdit()
            If G.ColumnCount <> nc Then G.ColumnCount = nc
            If G.RowCount <> nr Then G.RowCount = nr
            If s Is Nothing Then Return
            G.ColumnHeadersVisible = s.ColumnHeader.Visible
            G.RowHeadersVisible = s.RowHeader.Visible
            G.RowHeadersWidth = Math.Max(40, TextRenderer.MeasureText(CStr(nr), Font).Width + 20)
            If s.HeadHeight > 0 Then G.ColumnHeadersHeight = CInt(s.HeadHeight)
            G.DefaultCellStyle.Font = If(s.Def.Font, Font)
            G.RowHeadersDefaultCellStyle.BackColor = If(s.RowHead.Back.IsEmpty, SystemColors.Control, s.RowHead.Back)
            For c = 0 To nc - 1
                Dim l = s.Line(s.ColList, c), gc = G.Columns(c)
                If l Is Nothing Then Exit For
                Dim w = If(l.Size < 0, 60, CInt(l.Size))
                gc.SortMode = DataGridViewColumnSortMode.NotSortable
                gc.HeaderText = If(l.Label, Letters(c))
                gc.Visible = w > 0 AndAlso l.Visible
                If w > 0 Then gc.Width = w
                gc.Frozen = c < s.FrozenColumnCount
                gc.HeaderCell.Style = New DataGridViewCellStyle With {.BackColor = l.Head.Back, .ForeColor = l.Head.Fore, .Font = l.Head.Font, .Alignment = Align(l.Head.HAlign, l.Head.VAlign, 2)}
            Next
            For r = 0 To nr - 1
                Dim l = s.Line(s.RowList, r), gr = G.Rows(r)
                If l Is Nothing Then Exit For
                Dim h = If(l.Size < 0, 20, CInt(l.Size))
                If gr.Visible <> (h > 0) Then gr.Visible = h > 0
                If h > 0 AndAlso gr.Height <> h Then gr.Height = h
            Next
        End Sub

        ' Active cell and selection; moving the active cell drops the selection.
        Private Sub Place(s As SheetView, sel As Boolean)
            Dim r = s.ActiveRowIndex, c = s.ActiveColumnIndex, cc = G.CurrentCell
            If r >= 0 AndAlso r < G.RowCount AndAlso c < G.ColumnCount AndAlso (cc Is Nothing OrElse cc.RowIndex <> r OrElse cc.ColumnIndex <> c) AndAlso G.Rows(r).Visible AndAlso G.Columns(c).Visible Then
                G.CurrentCell = G(c, r)
                If Not sel Then s.Sel = Nothing
            End If
            If Not sel Then Return
            G.ClearSelection()
            Dim b = s.Sel
            If b Is Nothing Then Return
            For i = Math.Max(b.Row, 0) To Math.Min(b.Row + b.RowCount, G.RowCount) - 1
                For j = Math.Max(b.Column, 0) To Math.Min(b.Column + b.ColumnCount, G.ColumnCount) - 1
                    G(j, i).Selected = True
                Next
            Next
        End Sub

        Private Shared Function Letters(c As Integer) As String
            Return If(c < 26, "", Letters(c \ 26 - 1)) & ChrW(65 + c Mod 26)
        End Function

        ' general: the horizontal place of General (1 left, 2 centre).
        Private Shared Function Align(h As CellHorizontalAlignment, v As CellVerticalAlignment, general As Integer) As DataGridViewContentAlignment
            Dim hb = If(h = CellHorizontalAlignment.Center, 2, If(h = CellHorizontalAlignment.Right, 4, If(h = CellHorizontalAlignment.General, general, 1)))
            Return CType(hb << If(v = CellVerticalAlignment.Top, 0, If(v = CellVerticalAlignment.Bottom, 8, 4)), DataGridViewContentAlignment)
        End Function

        Private Shared Function Blend(c As Color) As Color
            Return Color.FromArgb((c.R * 3 + 51) \ 4, (c.G * 3 + 153) \ 4, (c.B * 3 + 255) \ 4)
        End Function

        ' A colour picker's text: a colour name or ARGB in hex.
        Private Shared Function ColorOf(text As String) As Color
            Dim n As Integer
            If Integer.TryParse(text.Replace("&H", ""), NumberStyles.HexNumber, CultureInfo.InvariantCulture, n) Then Return Color.FromArgb(n)
            Return Color.FromName(text)
        End Function

        Private Sub G_CellValueNeeded(sender As Object, e As DataGridViewCellValueEventArgs) Handles G.CellValueNeeded
            e.Value = ActiveSheet?.GetText(e.RowIndex, e.ColumnIndex)
        End Sub

        Private Sub G_CellValuePushed(sender As Object, e As DataGridViewCellValueEventArgs) Handles G.CellValuePushed
            ActiveSheet?.SetText(e.RowIndex, e.ColumnIndex, Convert.ToString(e.Value, CultureInfo.InvariantCulture))
        End Sub

        Private Sub G_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles G.CellFormatting
            Dim s = ActiveSheet
            If s Is Nothing OrElse e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            Dim st = s.Chain(e.RowIndex, e.ColumnIndex)
            Dim back = st.Select(Function(x) x.Back).FirstOrDefault(Function(x) Not x.IsEmpty)
            Dim fore = st.Select(Function(x) x.Fore).FirstOrDefault(Function(x) Not x.IsEmpty)
            If Not back.IsEmpty Then e.CellStyle.BackColor = back : e.CellStyle.SelectionBackColor = Blend(back)
            If Not fore.IsEmpty Then e.CellStyle.ForeColor = fore : e.CellStyle.SelectionForeColor = fore
            e.CellStyle.Font = If(st.Select(Function(x) x.Font).FirstOrDefault(Function(x) x IsNot Nothing), e.CellStyle.Font)
            e.CellStyle.Alignment = Align(st.Select(Function(x) x.HAlign).FirstOrDefault(Function(x) x <> 0), st.Select(Function(x) x.VAlign).FirstOrDefault(Function(x) x <> 0), 1)
            Dim t = TryCast(s.GetCellType(e.RowIndex, e.ColumnIndex), TextCellType)
            If t IsNot Nothing AndAlso t.PasswordChar <> ChrW(0) AndAlso Not (Editing AndAlso e.RowIndex = ER AndAlso e.ColumnIndex = EC) Then
                e.Value = New String(t.PasswordChar, s.GetText(e.RowIndex, e.ColumnIndex).Length)
                e.FormattingApplied = True
            End If
        End Sub

        ' Row header labels, the cell types that are drawn, and the focus renderer.
        Private Sub G_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles G.CellPainting
            Dim s = ActiveSheet
            If s Is Nothing OrElse e.RowIndex < 0 Then Return
            Dim gfx = e.Graphics, b = e.CellBounds, mid = TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter
            If e.ColumnIndex < 0 Then
                Dim l = s.Line(s.RowList, e.RowIndex)
                If l Is Nothing Then Return
                e.Paint(e.ClipBounds, DataGridViewPaintParts.All And Not DataGridViewPaintParts.ContentForeground)
                TextRenderer.DrawText(gfx, If(l.Label, CStr(e.RowIndex + 1)), If(l.Head.Font, e.CellStyle.Font), b, e.CellStyle.ForeColor, mid)
                e.Handled = True
                Return
            End If
            Dim t = s.GetCellType(e.RowIndex, e.ColumnIndex), d = s.Data(e.RowIndex, e.ColumnIndex)
            Dim text = s.GetText(e.RowIndex, e.ColumnIndex), font = e.CellStyle.Font, fore = e.CellStyle.ForeColor, box = Rectangle.Inflate(b, -2, -2)
            Dim bt = TryCast(t, ButtonCellType), ck = TryCast(t, CheckBoxCellType), pg = TryCast(t, ProgressCellType)
            If bt IsNot Nothing OrElse ck IsNot Nothing OrElse pg IsNot Nothing OrElse TypeOf t Is ColorPickerCellType Then
                e.PaintBackground(e.ClipBounds, True)
                If bt IsNot Nothing Then
                    Dim down = d IsNot Nothing AndAlso d.Down
                    ControlPaint.DrawButton(gfx, box, If(down, ButtonState.Pushed, ButtonState.Normal))
                    TextRenderer.DrawText(gfx, If(down, bt.TextDown, bt.Text), font, box, bt.TextColor, mid Or TextFormatFlags.WordBreak)
                ElseIf ck IsNot Nothing Then
                    Dim checked = d IsNot Nothing AndAlso TypeOf d.Value Is Boolean AndAlso CBool(d.Value)
                    ControlPaint.DrawCheckBox(gfx, New Rectangle(box.X, box.Y + (box.Height - 13) \ 2, 13, 13), If(checked, ButtonState.Checked, ButtonState.Normal))
                    TextRenderer.DrawText(gfx, If(checked, ck.TextTrue, ck.TextFalse), font, New Rectangle(box.X + 16, box.Y, box.Width - 16, box.Height), fore, TextFormatFlags.VerticalCenter)
                ElseIf pg IsNot Nothing Then
                    Dim v As Double
                    Double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, v)
                    Dim part = If(pg.Maximum > pg.Minimum, Math.Min(Math.Max((v - pg.Minimum) / (pg.Maximum - pg.Minimum), 0), 1), 0)
                    Using rest As New SolidBrush(If(pg.FillColor2.IsEmpty, e.CellStyle.BackColor, pg.FillColor2)), bar As New SolidBrush(pg.FillColor)
                        gfx.FillRectangle(rest, box)
                        gfx.FillRectangle(bar, box.X, box.Y, CInt(box.Width * part), box.Height)
                    End Using
                    If pg.ShowText Then TextRenderer.DrawText(gfx, text, font, box, fore, mid)
                Else
                    Using swatch As New SolidBrush(ColorOf(text))
                        gfx.FillRectangle(swatch, box.X, box.Y, box.Height, box.Height)
                    End Using
                    TextRenderer.DrawText(gfx, text, font, New Rectangle(box.X + box.Height + 3, box.Y, box.Width - box.Height - 3, box.Height), fore, TextFormatFlags.VerticalCenter)
                End If
                e.Paint(e.ClipBounds, DataGridViewPaintParts.Border)
                e.Handled = True
            End If
            Dim cc = G.CurrentCell
            If FocusRenderer IsNot Nothing AndAlso G.ContainsFocus AndAlso cc IsNot Nothing AndAlso cc.RowIndex = e.RowIndex AndAlso cc.ColumnIndex = e.ColumnIndex Then
                If Not e.Handled Then e.Paint(e.ClipBounds, DataGridViewPaintParts.All And Not DataGridViewPaintParts.Focus)
                FocusRenderer.Paint(gfx, b.X, b.Y, b.Width - 1, b.Height - 1, True, True, True, True)
                e.Handled = True
            End If
        End Sub

        Private Sub G_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles G.CellMouseClick
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            RaiseEvent CellClick(Me, New CellClickEventArgs(e.RowIndex, e.ColumnIndex, False))
            ' After the grid's own click handling: a handler of ButtonClicked may close the form,
            ' and Mono's grid goes on using its rows after this event.
            If e.Button = MouseButtons.Left Then Later(Sub()
                                                          If Not IsDisposed Then Act(e.RowIndex, e.ColumnIndex)
                                                      End Sub)
        End Sub

        ' Mono raises no cell click for the row header.
        Private Sub G_MouseClick(sender As Object, e As MouseEventArgs) Handles G.MouseClick
            Dim h = G.HitTest(e.X, e.Y)
            If h.Type = DataGridViewHitTestType.RowHeader Then RaiseEvent CellClick(Me, New CellClickEventArgs(h.RowIndex, 0, True))
        End Sub

        ' A click, Space or F4 on a check box, button, combo box or colour cell that is not locked.
        ' A check box toggles its value and a two-state button its state before ButtonClicked.
        Private Function Act(r As Integer, c As Integer) As Boolean
            Dim s = ActiveSheet
            If s Is Nothing OrElse s.CellLocked(r, c) Then Return False
            Dim t = s.GetCellType(r, c), d = s.Data(r, c, True)
            If d Is Nothing Then Return False
            If TypeOf t Is CheckBoxCellType Then
                d.Value = Not (TypeOf d.Value Is Boolean AndAlso CBool(d.Value))
            ElseIf TypeOf t Is ButtonCellType Then
                d.Down = DirectCast(t, ButtonCellType).TwoState AndAlso Not d.Down
            ElseIf TypeOf t Is ComboBoxCellType Then
                Later(Sub() DropDown(r, c, DirectCast(t, ComboBoxCellType)))
                Return True
            ElseIf TypeOf t Is ColorPickerCellType Then
                Later(Sub() PickColor(r, c, DirectCast(t, ColorPickerCellType)))
                Return True
            Else
                Return False
            End If
            s.Touch(1)
            RaiseEvent ButtonClicked(Me, New EditorNotifyEventArgs(Me, r, c))
            Return True
        End Function

        ' The chosen item becomes the cell's text and value; ComboCloseUp follows the closing.
        Private Sub DropDown(r As Integer, c As Integer, t As ComboBoxCellType)
            Dim m As New ContextMenuStrip
            For Each item In If(t.Items, New String() {})
                m.Items.Add(item)
            Next
            AddHandler m.ItemClicked, Sub(o, a) ActiveSheet?.SetText(r, c, a.ClickedItem.Text)
            AddHandler m.Closed, Sub(o, a) Later(Sub()
                                                      m.Dispose()
                                                      RaiseEvent ComboCloseUp(Me, New EditorNotifyEventArgs(Me, r, c))
                                                  End Sub)
            Dim rc = G.GetCellDisplayRectangle(c, r, False)
            m.Show(G, rc.Left, rc.Bottom)
        End Sub

        ' The chosen colour's name (ARGB in hex when it has none) becomes the cell's text.
        Private Sub PickColor(r As Integer, c As Integer, t As ColorPickerCellType)
            Using dlg As New ColorDialog With {.AnyColor = t.AnyColor, .AllowFullOpen = t.AllowFullOpen, .Color = ColorOf(ActiveSheet.GetText(r, c))}
                If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
                ActiveSheet.SetText(r, c, dlg.Color.Name)
            End Using
            RaiseEvent EditChange(Me, New EditorNotifyEventArgs(Me, r, c))
            RaiseEvent EditModeOff(Me, EventArgs.Empty)
        End Sub

        ' Only unlocked text (or untyped) cells are edited in place.
        Private Sub G_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles G.CellBeginEdit
            Dim s = ActiveSheet, t = s?.GetCellType(e.RowIndex, e.ColumnIndex)
            e.Cancel = s Is Nothing OrElse s.CellLocked(e.RowIndex, e.ColumnIndex) OrElse Not (TypeOf t Is TextCellType OrElse TypeOf t Is GeneralCellType) OrElse G.NoKeyEdit
            If e.Cancel Then Return
            ER = e.RowIndex : EC = e.ColumnIndex : EOrig = s.GetText(ER, EC) : ELast = EOrig : Editing = True
        End Sub

        Private Sub G_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles G.EditingControlShowing
            If Editor IsNot Nothing Then RemoveHandler Editor.TextChanged, AddressOf EditorChanged
            Editor = TryCast(e.Control, TextBox)
            If Editor Is Nothing Then Return
            Dim t = TryCast(ActiveSheet?.GetCellType(ER, EC), TextCellType)
            Editor.MaxLength = If(t Is Nothing, 32767, t.MaxLength)
            Editor.PasswordChar = If(t Is Nothing, ChrW(0), t.PasswordChar)
            AddHandler Editor.TextChanged, AddressOf EditorChanged
        End Sub

        ' Each change in the editor goes to the cell at once, then EditChange is raised.
        Private Sub EditorChanged(sender As Object, e As EventArgs)
            Dim s = ActiveSheet
            If s Is Nothing OrElse Not Editing OrElse Editor.Text = ELast Then Return
            ELast = Editor.Text
            s.SetText(ER, EC, ELast)
            RaiseEvent EditChange(Me, New EditorNotifyEventArgs(Me, ER, EC))
        End Sub

        Private Sub G_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles G.CellEndEdit
            Dim had = Editor IsNot Nothing AndAlso Editor.ContainsFocus
            EditEnded()
            If had Then Later(AddressOf Refocus)
        End Sub

        Private Sub EditEnded()
            If Not Editing Then Return
            Editing = False
            If Not NoOff Then RaiseEvent EditModeOff(Me, EventArgs.Empty)
        End Sub

        ' Under Mono an editor that closes with focus leaves nothing focused.
        Private Sub Refocus()
            If Not G.ContainsFocus Then G.Focus()
        End Sub

        ' Mono's CancelEdit raises no CellEndEdit.
        Private Sub Cancel()
            Dim had = G.ContainsFocus
            G.CancelEdit()
            G.EndEdit()
            EditEnded()
            If had Then Refocus()
        End Sub

        ' What was typed is dropped; text set meanwhile by the program stays.
        Private Sub Revert()
            Dim s = ActiveSheet
            If s.GetText(ER, EC) = ELast Then s.SetText(ER, EC, EOrig)
            ELast = s.GetText(ER, EC)
        End Sub

        Public Sub CancelCellEditing()
            If ActiveSheet Is Nothing OrElse Not Editing Then Return
            Revert()
            Later(Sub()
                      NoOff = True
                      Cancel()
                      NoOff = False
                  End Sub)
        End Sub

        Public Property EditMode As Boolean
            Get
                Return G.IsCurrentCellInEditMode
            End Get
            Set(v As Boolean)
                ' In this stub, setting EditMode only takes effect later on the UI thread, so
                ' reading EditMode right after setting it still gives the old state. In FarPoint
                ' Spread, setting it starts or ends editing at once.
                Later(Sub()
                          If Not v Then
                              G.EndEdit()
                          ElseIf G.BeginEdit(False) AndAlso Editor IsNot Nothing Then
                              Editor.Select(Editor.TextLength, 0)
                          End If
                      End Sub)
            End Set
        End Property

        ' A typed key starts editing by itself (the grid edits on keystroke, passing the key on).
        Public Sub StartCellEditing(e As EventArgs, selectAll As Boolean)
            If Not TypeOf e Is KeyEventArgs Then Later(Sub() G.BeginEdit(selectAll))
        End Sub

        Private Sub G_CurrentCellChanged(sender As Object, e As EventArgs) Handles G.CurrentCellChanged
            Dim s = ActiveSheet, cc = G.CurrentCell
            If Busy OrElse s Is Nothing OrElse cc Is Nothing Then Return
            Dim r = s.ActiveRowIndex, c = s.ActiveColumnIndex
            s.AR = cc.RowIndex : s.AC = cc.ColumnIndex
            If r >= 0 AndAlso (r <> cc.RowIndex OrElse c <> cc.ColumnIndex) Then RaiseEvent LeaveCell(Me, New LeaveCellEventArgs(r, c))
        End Sub

        Private Sub G_SelectionChanged(sender As Object, e As EventArgs) Handles G.SelectionChanged
            Dim s = ActiveSheet
            If Busy OrElse s Is Nothing Then Return
            Dim sel = G.SelectedCells.Cast(Of DataGridViewCell)().ToList()
            If sel.Count = 0 Then s.Sel = Nothing : Return
            Dim r = sel.Min(Function(x) x.RowIndex), c = sel.Min(Function(x) x.ColumnIndex)
            s.Sel = New CellRange(r, c, sel.Max(Function(x) x.RowIndex) - r + 1, sel.Max(Function(x) x.ColumnIndex) - c + 1)
        End Sub

        ' The tip starts as the cell's note, else its text, and shows for a note or text wider
        ' than the column.
        Private Sub G_CellMouseEnter(sender As Object, e As DataGridViewCellEventArgs) Handles G.CellMouseEnter
            Dim s = ActiveSheet, shown = ""
            If s IsNot Nothing AndAlso e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
                Dim note = s.Data(e.RowIndex, e.ColumnIndex)?.Note, text = s.GetText(e.RowIndex, e.ColumnIndex)
                Dim a As New TextTipFetchEventArgs(e.RowIndex, e.ColumnIndex, If(String.IsNullOrEmpty(note), text, note), Not String.IsNullOrEmpty(note) OrElse TextRenderer.MeasureText(text, G.Font).Width > G.Columns(e.ColumnIndex).Width)
                RaiseEvent TextTipFetch(Me, a)
                If a.ShowTip Then shown = a.TipText
            End If
            Tip.Hide(G)
            If shown <> "" Then
                Dim p = G.PointToClient(Cursor.Position)
                Tip.Show(shown, G, p.X + 12, p.Y + 18, 5000)
            End If
        End Sub

        ' Keys the grid gets first: clipboard keys, Space/F4 on clickable cells, and the dialog keys,
        ' which raise DialogKey. A move of the active cell by the handler takes the place of the
        ' grid's own move; a key held by an input map goes on to the form.
        Friend Function SpreadKey(k As Keys) As Boolean
            Dim s = ActiveSheet, code = k And Keys.KeyCode, cc = G.CurrentCell
            If s Is Nothing Then Return False
            If k = Keys.Escape AndAlso Editing Then
                Revert()
                Cancel()
                Return True
            End If
            If (k And Keys.Modifiers) = Keys.Control AndAlso (code = Keys.C OrElse code = Keys.X OrElse code = Keys.V) AndAlso Not Editing Then
                If code = Keys.C Then
                    s.ClipboardCopy(s.Block, ClipboardCopyOptions.All)
                ElseIf code = Keys.X Then
                    s.ClipboardCut(ClipboardCopyOptions.All)
                Else
                    Dim rg = s.Paste(Clipboard.GetDataObject())
                    If rg IsNot Nothing Then RaiseEvent ClipboardPasted(Me, New ClipboardPastedEventArgs(rg))
                End If
                Return True
            End If
            If (k = Keys.Space OrElse k = Keys.F4) AndAlso Not Editing AndAlso cc IsNot Nothing AndAlso Act(cc.RowIndex, cc.ColumnIndex) Then Return True
            If Not {Keys.Tab, Keys.Enter, Keys.Up, Keys.Down, Keys.Left, Keys.Right}.Contains(code) Then Return False
            Dim r = s.ActiveRowIndex, c = s.ActiveColumnIndex
            RaiseEvent DialogKey(Me, New DialogKeyEventArgs(k))
            Dim moved = r <> s.ActiveRowIndex OrElse c <> s.ActiveColumnIndex
            If moved Then Sync()
            If Maps.Values.Any(Function(m) m.Map.ContainsKey(k)) Then
                MyBase.ProcessDialogKey(k)
                Return True
            End If
            Return moved
        End Function

        Private Sub G_KeyDown(sender As Object, e As KeyEventArgs) Handles G.KeyDown
            OnKeyDown(e)
        End Sub

        Private Sub G_KeyUp(sender As Object, e As KeyEventArgs) Handles G.KeyUp
            OnKeyUp(e)
        End Sub

        Public Overrides ReadOnly Property Focused As Boolean
            Get
                Return ContainsFocus
            End Get
        End Property

        ' GotFocus and LostFocus tell of focus entering and leaving the whole spread, grid and
        ' editor together; focus given to the spread itself goes on to the grid.
        Protected Overrides Sub OnGotFocus(e As EventArgs)
            If InFocus Then MyBase.OnGotFocus(e) Else G.Focus()
        End Sub

        Protected Overrides Sub OnLostFocus(e As EventArgs)
            If InFocus Then MyBase.OnLostFocus(e)
        End Sub

        Protected Overrides Sub OnEnter(e As EventArgs)
            MyBase.OnEnter(e)
            Signal(True)
        End Sub

        Protected Overrides Sub OnLeave(e As EventArgs)
            MyBase.OnLeave(e)
            Later(Sub()
                      If Not ContainsFocus Then Signal(False)
                  End Sub)
        End Sub

        Private Sub Signal(got As Boolean)
            If got = Inside Then Return
            Inside = got
            InFocus = True
            If got Then OnGotFocus(EventArgs.Empty) Else OnLostFocus(EventArgs.Empty)
            InFocus = False
        End Sub

        Protected Overrides Sub OnContextMenuStripChanged(e As EventArgs)
            MyBase.OnContextMenuStripChanged(e)
            G.ContextMenuStrip = ContextMenuStrip
        End Sub

        ' Scrolls so that row is at the given place.
        Public Sub ShowRow(viewportRow As Integer, row As Integer, position As VerticalPosition)
            ' This stub ignores viewportRow and always scrolls its single grid. In FarPoint
            ' Spread, that argument picks which viewport of a split view is scrolled.
            OnUI(Sub()
                     Dim n = Math.Max(G.DisplayedRowCount(False), 1)
                     ScrollTo(Math.Max(If(position = VerticalPosition.Bottom, row - n + 1, If(position = VerticalPosition.Center, row - n \ 2, row)), 0), -1)
                 End Sub)
        End Sub

        ' Scrolls row and column to the top left.
        Public Sub ShowCell(viewportRow As Integer, viewportColumn As Integer, row As Integer, column As Integer, verticalPosition As VerticalPosition, horizontalPosition As HorizontalPosition)
            ' This stub ignores both viewport indexes and both position arguments. FarPoint Spread
            ' places the cell in the chosen viewport as verticalPosition and horizontalPosition
            ' ask.
            OnUI(Sub() ScrollTo(row, column))
        End Sub

        Private Sub ScrollTo(row As Integer, column As Integer)
            Try
                If row >= 0 AndAlso G.RowCount > 0 Then G.FirstDisplayedScrollingRowIndex = Math.Min(row, G.RowCount - 1)
                If column >= 0 AndAlso G.ColumnCount > 0 Then G.FirstDisplayedScrollingColumnIndex = Math.Min(column, G.ColumnCount - 1)
            Catch ex As Exception
                ' A hidden row or column cannot be scrolled to.
            End Try
        End Sub
    End Class

    Public Class SheetViewCollection
        Private ReadOnly Spread As FpSpread, Items As New List(Of SheetView)

        Friend Sub New(spread As FpSpread)
            Me.Spread = spread
        End Sub

        ' Raising the count adds new sheets.
        Public Property Count As Integer
            Get
                Return Items.Count
            End Get
            Set(v As Integer)
                While Items.Count < v
                    Items.Add(New SheetView With {.Owner = Spread})
                End While
                If v < Items.Count Then Items.RemoveRange(v, Items.Count - v)
                Spread.Changed(Spread.ActiveSheet, 7)
            End Set
        End Property

        Default Public Property Item(index As Integer) As SheetView
            Get
                Return Items(index)
            End Get
            Set(v As SheetView)
                Items(index) = v
                v.Owner = Spread
                Spread.Changed(Spread.ActiveSheet, 7)
            End Set
        End Property

        Public Sub AddRange(sheets As SheetView())
            For Each s In sheets
                s.Owner = Spread
                Items.Add(s)
            Next
            Spread.Changed(Spread.ActiveSheet, 7)
        End Sub
    End Class

    Friend Class SheetGrid
        Inherits DataGridView
        Private ReadOnly Spread As FpSpread

        Friend Sub New(spread As FpSpread)
            Me.Spread = spread
            VirtualMode = True
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            AllowUserToOrderColumns = False
            SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
            ClipboardCopyMode = DataGridViewClipboardCopyMode.Disable
            ShowCellToolTips = False
            EnableHeadersVisualStyles = False
            ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.EnableResizing
            RowHeadersWidth = 40
            RowTemplate.Height = 20
            DefaultCellStyle.SelectionBackColor = Color.FromArgb(204, 230, 255)
            DefaultCellStyle.SelectionForeColor = Color.Black
        End Sub

        Protected Overrides Function ProcessDialogKey(keyData As Keys) As Boolean
            Return Spread.SpreadKey(keyData) OrElse MyBase.ProcessDialogKey(keyData)
        End Function

        Protected Overrides Function ProcessDataGridViewKey(e As KeyEventArgs) As Boolean
            Return Spread.SpreadKey(e.KeyData) OrElse MyBase.ProcessDataGridViewKey(e)
        End Function

        ' Mono starts editing from any key message, also a key-up (as of C after Ctrl+C) or a
        ' control character; CellBeginEdit refuses those.
        Friend NoKeyEdit As Boolean

        Protected Overrides Function ProcessKeyEventArgs(ByRef m As Message) As Boolean
            NoKeyEdit = m.Msg = &H101 OrElse m.Msg = &H105 OrElse (m.Msg = &H102 AndAlso m.WParam.ToInt64() < 32)
            Try
                Return MyBase.ProcessKeyEventArgs(m)
            Finally
                NoKeyEdit = False
            End Try
        End Function
    End Class

End Namespace
