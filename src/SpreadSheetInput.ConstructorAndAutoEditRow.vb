' Sets up the control and appends a locked marker row to the spreadsheet's first sheet.
' AddRowAutoEditSpread re-runs itself on the UI thread when called from another thread, then adds
' a last row, styles it with "*", spans it and fits its height.
Imports FarPoint.Excel
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Partial Public Class SpreadSheetInput
    Inherits System.Windows.Forms.UserControl

    Public Sub New(Optional ESCKeyClosesParentForm As Boolean = False)
        MyClass.InitializeComponent()
        _ESCKeyClosesParentForm = ESCKeyClosesParentForm
    End Sub

    Public Sub AddRowAutoEditSpread()
        If Me.InvokeRequired Then
            Dim MyDelegate As New dAddRowAutoEditSpread(AddressOf AddRowAutoEditSpread)
            Try
                ' Invoke blocks until the UI thread runs this same method; any exception is
                ' rethrown to the caller.
                Me.Invoke(MyDelegate, New Object() {})
            Catch ex As Exception
                Throw
            End Try
        Else
            EditSpread.ActiveSheet.RowCount += 1
            ' The new row's index is RowCount - 1, so growing from 5 rows to 6 styles row 5.
            With Me.EditSpread.Sheets(0).Cells(EditSpread.Sheets(0).RowCount - 1, 0)
                .Locked = True
                .CellType = New TextCellType()
                .Text = "*"
                .BackColor = Color.LightGray
                .Font = New Font("MS Sans Serif", 14, FontStyle.Regular)
                .VerticalAlignment = CellVerticalAlignment.Center
                .HorizontalAlignment = CellHorizontalAlignment.Left
                .Note = ""
                .Locked = True
            End With
            ' Spans one row by every column, so the "*" cell covers the whole new row.
            EditSpread.Sheets(0).AddSpanCell(EditSpread.Sheets(0).RowCount - 1, 0, 1, EditSpread.Sheets(0).ColumnCount)
            With Me.EditSpread.Sheets(0).Rows(EditSpread.Sheets(0).RowCount - 1)
                ' Runs after the 14-point font and span are set, so the fitted height reflects
                ' them.
                .Height = .GetPreferredHeight
            End With
        End If
    End Sub

End Class
