Option Explicit On
Option Infer On

Imports System.ComponentModel
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread
Imports FarPoint.Win

Partial Public Class SpreadSheetInput
    Inherits System.Windows.Forms.UserControl

#Region "Edit Spread (EditSpread)"
    ' ******************************************************************************************************************
    ' EDIT SPREAD (EditSpread)
    ' ******************************************************************************************************************

#Region "EditSpread Adding rows"

#Region "AddRowEditSpread - Add a rows to the EditSpread "

    ' *************************************************************************************
    '   Function:  AddRowEditSpread
    '
    '   Description:
    '     This Function will add the specified number of rows to the EditSpread 
    ' 
    '   Parameters:
    '      AutoRowValidFlg - Flag which determines what type of rows to add.  When TRUE (normally) an auto row will be 
    '                           added.  When FALSE a row will be added before the row so that the user can change 
    '                           details before the auto row is added.
    '      UseSelections - Flag which determines what type of rows to add (UseEqual, New or Selection).  When TRUE
    '                         only Selection type rows will be added.  When FALSE, if AutoRowValidFlg is also FALSE
    '                         a New type of row will be added.
    '      NumberOfRows - Contains the number of rows that need its be added to the InputArray
    ' 
    '   Returns:
    '       True - Row(s) was (were) added successfully
    '       False - Problem adding row(s) 
    ' *************************************************************************************
    Public Function AddRowEditSpread(ByVal AutoRowValidFlg As Boolean, _
                                      ByVal UseSelections As Boolean, ByVal NumberOfRows As Integer) As Boolean
        ' The function can be called from a worker thread. Invoke blocks until the UI thread has
        ' run the same call, and the arguments must be in parameter order. Any exception from that
        ' call is swallowed, and this path then returns False.
        If Me.InvokeRequired Then
            ' "Invoke" the specified delegate.
            Dim d As New dAddRowEditSpread(AddressOf AddRowEditSpread)
            Try
                ' The array order must match AddRowEditSpread(AutoRowValidFlg, UseSelections,
                ' NumberOfRows), or the values will bind to the wrong parameters.
                Return CBool(Me.Invoke(d, New Object() {AutoRowValidFlg, UseSelections, NumberOfRows}))
            Catch ex As Exception

            End Try
        Else
            ' Nothing in the loop sets this to False, so a call that runs on the UI thread always
            ' returns True.
            Dim RowAddedSuccessfullyFlg As Boolean = True
            ' This is set only by the EditTextWithEqual branch and is never cleared. Once any
            ' added row uses that branch, the counter after the loop advances by the full
            ' NumberOfRows.
            Dim AddingDescriptionRowFlg As Boolean = False ' Need to see if a description row needs to be added following a UseEqual row
            ' When NumberOfRows is zero or negative the loop does not run, and the function
            ' returns True without changing anything.
            For i As Integer = 1 To NumberOfRows
                ' Both placement branches assign this before any cell is written. The template
                ' code below relies on it being a valid row in the resized Cells array.
                Dim rowIdx As Integer = -1

                ' Adding row(s) since the entire column was not empty
                If Not AutoRowValidFlg AndAlso Me.EditSpread.ActiveSheet.RowCount >= 1 Then
                    ' Need to add a row before the last row
                    Me.EditSpread.ActiveSheet.ActiveRow.Add()

                    ' Get the row number of the new row
                    rowIdx = Me.EditSpread.ActiveSheet.ActiveRowIndex

                    ' Increment row count
                    Info.InputArray.Edit.Array.Settings(False, Info.InputArray.Edit.Array.RowCount + 1, 0, 0, 0, False, Nothing)

                    ' ******************************************
                    ' Copy previous row to the extra row created
                    ' ******************************************
                    ' Need to create RowStruct object so it can be used in this application
                    Dim rData As New InfoStruct.SpreadSheetStruct.RowStruct

                    ' Get the data for the row and column object.  If the row is being added before the last row,
                    ' then the row to use is the next row.  
                    rData = Info.InputArray.Edit.Array.Rows(Info.InputArray.Edit.Array.RowCount - 2)

                    ' Now need to add the row data to the new row added
                    Info.InputArray.Edit.Array.SetRow(Info.InputArray.Edit.Array.RowCount - 1, rData)

                    ' *******************************************************************************************
                    ' Need to adjust the size of input the cells and rows array to reflect the extra rows added
                    ' *******************************************************************************************
                    Dim TempInputCells As InfoStruct.SpreadSheetStruct.CellStruct(,) = Info.InputArray.Edit.Array.Cells
                    ' ReDim without Preserve replaces the arrays with new, empty ones. These
                    ' locals keep references to the old arrays so their contents can be copied
                    ' back.
                    Dim TempInputRows As InfoStruct.SpreadSheetStruct.RowStruct() = Info.InputArray.Edit.Array.Rows

                    ' This is the row count of Cells before growth. Rows is assumed to have the
                    ' same length, because it is indexed by the same counter below.
                    Dim rc As Integer = Info.InputArray.Edit.Array.Cells.GetLength(0)
                    Dim cc As Integer = Info.InputArray.Edit.Array.Cells.GetLength(1)

                    ' ReDim Preserve can only change the last dimension, and rows are the first
                    ' dimension here. So the array is rebuilt at rc + 1 rows by cc columns and
                    ' then filled by hand.
                    ReDim Info.InputArray.Edit.Array.Cells(rc, cc - 1)   'Add a row

                    ReDim Info.InputArray.Edit.Array.Rows(rc)   'Add row attributes

                    ' This copy shifts rows down from rowIdx. Example: rc = 5 (rows 0 to 4),
                    ' rowIdx = 2, and the sheet has 7 rows after the add. Rows 0 and 1 keep their
                    ' data. Row 2 keeps old row 2, because 2 < 7 - 2. Rows 3 to 5 receive old rows
                    ' 2 to 4. The new slot therefore starts as a copy of the row it was inserted
                    ' at.
                    For c As Integer = 0 To rc
                        For cindex As Integer = 0 To cc - 1
                            If c < rowIdx Then
                                Info.InputArray.Edit.Array.Cells(c, cindex) = TempInputCells(c, cindex)
                            ElseIf c = rowIdx AndAlso (c < Me.EditSpread.ActiveSheet.RowCount - 2 OrElse c = 0) Then
                                Info.InputArray.Edit.Array.Cells(c, cindex) = TempInputCells(c, cindex)
                            Else
                                Info.InputArray.Edit.Array.Cells(c, cindex) = TempInputCells(c - 1, cindex)
                            End If
                        Next

                        ' Row attributes are shifted with exactly the same rules as the cells, so
                        ' Rows(c) keeps describing Cells(c, *).
                        If c < rowIdx Then
                            Info.InputArray.Edit.Array.Rows(c) = TempInputRows(c)
                        ElseIf c = rowIdx AndAlso (c < Me.EditSpread.ActiveSheet.RowCount - 2 OrElse c = 0) Then
                            Info.InputArray.Edit.Array.Rows(c) = TempInputRows(c)
                        Else
                            Info.InputArray.Edit.Array.Rows(c) = TempInputRows(c - 1)

                        End If
                    Next
                    '**************************************************************************End of ReDim
                    '***************************************************************************************
                    ' Adding the row at the end of the table
                Else
                    ' Add row to spread sheet
                    Me.EditSpread.ActiveSheet.ActiveRow.Add()

                    ' Now need to determine the active row
                    Me.EditSpread.ActiveSheet.ActiveRowIndex = EditSpread.ActiveSheet.RowCount - 2

                    ' Set the rowIdx 
                    rowIdx = Me.EditSpread.ActiveSheet.ActiveRowIndex

                    ' Increment row count
                    Info.InputArray.Edit.Array.Settings(False, Info.InputArray.Edit.Array.RowCount + 1, 0, 0, 0, False, Nothing)
                    ' ******************************************
                    ' Copy previous row to the extra row created
                    ' ******************************************
                    ' Need to create RowStruct object so it can be used in this application
                    Dim rData As New InfoStruct.SpreadSheetStruct.RowStruct

                    ' Get the data for the row and column object.  If the row is being added before the last row,
                    ' then the row to use is the next row.  
                    rData = Info.InputArray.Edit.Array.Rows(Info.InputArray.Edit.Array.RowCount - 2)

                    ' Now need to add the row data to the new row added
                    Info.InputArray.Edit.Array.SetRow(Info.InputArray.Edit.Array.RowCount - 1, rData)

                    ' *******************************************************************************************
                    ' Need to adjust the size of input the cells and rows array to reflect the extra rows added
                    ' *******************************************************************************************
                    Dim TempInputCells As InfoStruct.SpreadSheetStruct.CellStruct(,) = Info.InputArray.Edit.Array.Cells
                    ' Same capture as in the insert branch. The old arrays must be held before
                    ' ReDim discards them.
                    Dim TempInputRows As InfoStruct.SpreadSheetStruct.RowStruct() = Info.InputArray.Edit.Array.Rows

                    ' rc is the old row count of Cells, and Rows must have the same length.
                    Dim rc As Integer = Info.InputArray.Edit.Array.Cells.GetLength(0)
                    Dim cc As Integer = Info.InputArray.Edit.Array.Cells.GetLength(1)

                    ' This rebuilds Cells with one more row. Preserve cannot grow the first
                    ' dimension.
                    ReDim Info.InputArray.Edit.Array.Cells(rc, cc - 1)   'Add a row

                    ReDim Info.InputArray.Edit.Array.Rows(rc)   'Add row attributes

                    ' Appending copies rows 0 to rc - 1 unchanged and fills the new last entry
                    ' from the old last row. Example: with rc = 4, entries 0 to 3 are kept and
                    ' entry 4 is a copy of old entry 3.
                    For c As Integer = 0 To rc
                        For cindex As Integer = 0 To cc - 1
                            If c < rc Then
                                Info.InputArray.Edit.Array.Cells(c, cindex) = TempInputCells(c, cindex)
                            Else
                                Info.InputArray.Edit.Array.Cells(c, cindex) = TempInputCells(c - 1, cindex)
                            End If
                        Next

                        ' Row attributes follow the same append rule, so Rows stays aligned with
                        ' Cells.
                        If c < rc Then
                            Info.InputArray.Edit.Array.Rows(c) = TempInputRows(c)
                        Else
                            Info.InputArray.Edit.Array.Rows(c) = TempInputRows(c - 1)

                        End If
                    Next
                End If
                '**************************************************************************End of ReDim
                '***************************************************************************************

                ' *****************************************
                ' *****************************************
                ' Handle adding the UseEqual information
                ' *****************************************
                ' *****************************************
                If Info.InputArray.Edit.EditWithMultipleSelectionsFound Then
                    ' Starting at -1 makes the first template that is present land in column 0.
                    ' Later cells then take the next free index, so a missing heading shifts the
                    ' selection and description cells one column to the left.
                    Dim colIdx As Integer = -1

                    ' Start with heading
                    If Not IsNothing(Info.InputArray.Edit.EditWithMultipleSelections.Heading.Column) AndAlso Info.InputArray.Edit.EditWithMultipleSelections.Heading.Column.Initialized Then
                        colIdx += 1
                        Info.InputArray.Edit.Array.SetColumn(colIdx, Info.InputArray.Edit.EditWithMultipleSelections.Heading.Column)
                        ' Need to create CellStruct object so it can be used in this application
                        Dim cData As New InfoStruct.SpreadSheetStruct.CellStruct
                        cData.Settings(InfoStruct.Categories.Heading, _
                                       Info.InputArray.Edit.EditWithMultipleSelections.Heading.Cell.Type, _
                                       Info.InputArray.Edit.EditWithMultipleSelections.Heading.Cell.BackColor, _
                                       Info.InputArray.Edit.EditWithMultipleSelections.Heading.Cell.ForeColor, _
                                       Info.InputArray.Edit.EditWithMultipleSelections.Heading.Cell.RowSpan, _
                                       Info.InputArray.Edit.EditWithMultipleSelections.Heading.Cell.ColumnSpan, _
                                       Info.InputArray.Edit.EditWithMultipleSelections.Heading.Cell.Note, _
                                       Info.InputArray.Edit.EditWithMultipleSelections.Heading.Cell.Locked, _
                                       Info.InputArray.Edit.EditWithMultipleSelections.Heading.Cell.HasError, _
                                       Info.InputArray.Edit.EditWithMultipleSelections.Heading.Cell.ErrorMsg, _
                                       "Red", _
                                       False, False, False)
                        cData.Text.Settings(Info.InputArray.Edit.EditWithMultipleSelections.Heading.Cell.Text.Font.Name, _
                                            Info.InputArray.Edit.EditWithMultipleSelections.Heading.Cell.Text.Font.Size, _
                                            Info.InputArray.Edit.EditWithMultipleSelections.Heading.Cell.Text.Font.Bold, _
                                            Info.InputArray.Edit.EditWithMultipleSelections.Heading.Cell.Text.Font.Italic, _
                                            Info.InputArray.Edit.EditWithMultipleSelections.Heading.Cell.Text.Font.Strikeout, _
                                            Info.InputArray.Edit.EditWithMultipleSelections.Heading.Cell.Text.VerticalAlignment, _
                                            Info.InputArray.Edit.EditWithMultipleSelections.Heading.Cell.Text.HorizontalAlignment, _
                                            "", "", "", False, False, "", "", "")
                        cData.Operation.Settings(0, False, Nothing)
                        ' SetCell depends on the Cells array already having been grown above. The
                        ' resize must stay before any template is applied.
                        Info.InputArray.Edit.Array.SetCell(rowIdx, colIdx, cData)
                    End If

                    If Not IsNothing(Info.InputArray.Edit.EditWithMultipleSelections.Selection.Column) Then
                        ' Selection.Cell must have at least as many entries as Selection.Column,
                        ' because both are read with the same index.
                        For index As Integer = 0 To Info.InputArray.Edit.EditWithMultipleSelections.Selection.Column.Length - 1
                            ' Copy selection column object to the Edit array
                            colIdx += 1
                            ' Each pass writes the current selection's column into the slot
                            ' given by colIdx, matching its cell.
                            Info.InputArray.Edit.Array.SetColumn(colIdx, Info.InputArray.Edit.EditWithMultipleSelections.Selection.Column(index))
                            ' Need to create CellStruct object so it can be used in this application
                            Dim cData As New InfoStruct.SpreadSheetStruct.CellStruct
                            cData.Settings(InfoStruct.Categories.Selection, _
                                           Info.InputArray.Edit.EditWithMultipleSelections.Selection.Cell(index).Type, _
                                           Info.InputArray.Edit.EditWithMultipleSelections.Selection.Cell(index).BackColor, _
                                           Info.InputArray.Edit.EditWithMultipleSelections.Selection.Cell(index).ForeColor, _
                                           Info.InputArray.Edit.EditWithMultipleSelections.Selection.Cell(index).RowSpan, _
                                           Info.InputArray.Edit.EditWithMultipleSelections.Selection.Cell(index).ColumnSpan, _
                                           Info.InputArray.Edit.EditWithMultipleSelections.Selection.Cell(index).Note, _
                                           Info.InputArray.Edit.EditWithMultipleSelections.Selection.Cell(index).Locked, _
                                           Info.InputArray.Edit.EditWithMultipleSelections.Selection.Cell(index).HasError, _
                                           Info.InputArray.Edit.EditWithMultipleSelections.Selection.Cell(index).ErrorMsg, _
                                           "Red", _
                                           False, False, False)
                            ' Only selection cells copy the template's Text.Array. Heading and
                            ' description cells pass an empty string in that position.
                            cData.Text.Settings(Info.InputArray.Edit.EditWithMultipleSelections.Selection.Cell(index).Text.Font.Name, _
                                                Info.InputArray.Edit.EditWithMultipleSelections.Selection.Cell(index).Text.Font.Size, _
                                                Info.InputArray.Edit.EditWithMultipleSelections.Selection.Cell(index).Text.Font.Bold, _
                                                Info.InputArray.Edit.EditWithMultipleSelections.Selection.Cell(index).Text.Font.Italic, _
                                                Info.InputArray.Edit.EditWithMultipleSelections.Selection.Cell(index).Text.Font.Strikeout, _
                                                Info.InputArray.Edit.EditWithMultipleSelections.Selection.Cell(index).Text.VerticalAlignment, _
                                                Info.InputArray.Edit.EditWithMultipleSelections.Selection.Cell(index).Text.HorizontalAlignment, "", "", _
                                                Info.InputArray.Edit.EditWithMultipleSelections.Selection.Cell(index).Text.Array, _
                                                False, False, "", "", "")
                            cData.Browse.Settings(Info.InputArray.Edit.EditWithMultipleSelections.Selection.Cell(index).Browse.Type, _
                                                  Info.InputArray.Edit.EditWithMultipleSelections.Selection.Cell(index).Browse.Title, _
                                                  Info.InputArray.Edit.EditWithMultipleSelections.Selection.Cell(index).Browse.Filename, _
                                                  Info.InputArray.Edit.EditWithMultipleSelections.Selection.Cell(index).Browse.InitialDirectory, _
                                                  Info.InputArray.Edit.EditWithMultipleSelections.Selection.Cell(index).Browse.Filter, _
                                                  Info.InputArray.Edit.EditWithMultipleSelections.Selection.Cell(index).Browse.CheckFileExists, _
                                                  Info.InputArray.Edit.EditWithMultipleSelections.Selection.Cell(index).Browse.Multiselect)
                            cData.Operation.Settings(0, False, Nothing)
                            Info.InputArray.Edit.Array.SetCell(rowIdx, colIdx, cData)
                        Next
                    End If

                    ' Continue with description
                    If Not IsNothing(Info.InputArray.Edit.EditWithMultipleSelections.Description.Column) AndAlso Info.InputArray.Edit.EditWithMultipleSelections.Description.Column.Initialized Then
                        colIdx += 1
                        ' The description column goes to the same colIdx the description cell
                        ' receives.
                        Info.InputArray.Edit.Array.SetColumn(colIdx, Info.InputArray.Edit.EditWithMultipleSelections.Description.Column)
                        ' Need to create CellStruct object so it can be used in this application
                        Dim cData As New InfoStruct.SpreadSheetStruct.CellStruct
                        cData.Settings(InfoStruct.Categories.Description, _
                                       Info.InputArray.Edit.EditWithMultipleSelections.Description.Cell.Type, _
                                       Info.InputArray.Edit.EditWithMultipleSelections.Description.Cell.BackColor, _
                                       Info.InputArray.Edit.EditWithMultipleSelections.Description.Cell.ForeColor, _
                                       Info.InputArray.Edit.EditWithMultipleSelections.Description.Cell.RowSpan, _
                                       Info.InputArray.Edit.EditWithMultipleSelections.Description.Cell.ColumnSpan, _
                                       Info.InputArray.Edit.EditWithMultipleSelections.Description.Cell.Note, _
                                       Info.InputArray.Edit.EditWithMultipleSelections.Description.Cell.Locked, _
                                       Info.InputArray.Edit.EditWithMultipleSelections.Description.Cell.HasError, _
                                       Info.InputArray.Edit.EditWithMultipleSelections.Description.Cell.ErrorMsg, _
                                       "Red", _
                                       False, False, False)
                        cData.Text.Settings(Info.InputArray.Edit.EditWithMultipleSelections.Description.Cell.Text.Font.Name, _
                                            Info.InputArray.Edit.EditWithMultipleSelections.Description.Cell.Text.Font.Size, _
                                            Info.InputArray.Edit.EditWithMultipleSelections.Description.Cell.Text.Font.Bold, _
                                            Info.InputArray.Edit.EditWithMultipleSelections.Description.Cell.Text.Font.Italic, _
                                            Info.InputArray.Edit.EditWithMultipleSelections.Description.Cell.Text.Font.Strikeout, _
                                            Info.InputArray.Edit.EditWithMultipleSelections.Description.Cell.Text.VerticalAlignment, _
                                            Info.InputArray.Edit.EditWithMultipleSelections.Description.Cell.Text.HorizontalAlignment, _
                                            "", "", "", False, False, "", "", "")
                        cData.Operation.Settings(0, False, Nothing)
                        Info.InputArray.Edit.Array.SetCell(rowIdx, colIdx, cData)
                    End If
                    ' This call comes only after every cell of rowIdx has been filled. The colour
                    ' loop that follows runs after it, so the modified colour overrides any back
                    ' colour this call sets.
                    SetupEditSpreadRow_Invoke(rowIdx)

                    ' To change the cell color if cell data was modified so that the User can tell.
                    For colIndex As Integer = 0 To Info.InputArray.Edit.Array.Columns.Length - 1
                        ' This loop covers every column of the row, including columns that
                        ' received no template cell. It writes to Sheets(0), so it reaches the new
                        ' row only when that sheet is the active sheet used above.
                        EditSpread.Sheets(0).Cells(rowIdx, colIndex).BackColor = TesterParameters.SpreadSheetModified
                        ' Each new cell is flagged individually, as well as the whole array being
                        ' flagged below.
                        Info.InputArray.Edit.Array.Cells(rowIdx, colIndex).isModifiedByUser = True
                    Next

                    ' Mark new row as modified by the user and thus cannot be reverted to the original 
                    ' version.
                    Info.InputArray.Edit.Array.isModifiedByUser = True

                    ' Mark new row as not able to be reverted to the original version.
                    Info.InputArray.Edit.Array.isNOTallowedtoRevert = True

                    ' *****************************************
                    ' *****************************************
                    ' Handle adding specific selections
                    ' *****************************************
                    ' *****************************************
                ElseIf Not UseSelections Then
                    ' Not adding UseEqual information so we are dealing with a "New" or "Selection" row type
                    Dim colIdx As Integer = -1

                    ' Start with heading
                    If Not IsNothing(Info.InputArray.Edit.EditText.Heading.Column) Then
                        colIdx += 1
                        Info.InputArray.Edit.Array.SetColumn(colIdx, Info.InputArray.Edit.EditText.Heading.Column)
                        ' Need to create CellStruct object so it can be used in this application
                        Dim cData As New InfoStruct.SpreadSheetStruct.CellStruct
                        cData.Settings(InfoStruct.Categories.Heading, _
                                       Info.InputArray.Edit.EditText.Heading.Cell.Type, _
                                       Info.InputArray.Edit.EditText.Heading.Cell.BackColor, _
                                       Info.InputArray.Edit.EditText.Heading.Cell.ForeColor, _
                                       Info.InputArray.Edit.EditText.Heading.Cell.RowSpan, _
                                       Info.InputArray.Edit.EditText.Heading.Cell.ColumnSpan, _
                                       Info.InputArray.Edit.EditText.Heading.Cell.Note, _
                                       Info.InputArray.Edit.EditText.Heading.Cell.Locked, _
                                       Info.InputArray.Edit.EditText.Heading.Cell.HasError, _
                                       Info.InputArray.Edit.EditText.Heading.Cell.ErrorMsg, _
                                       "Red", _
                                       False, False, False)
                        cData.Text.Settings(Info.InputArray.Edit.EditText.Heading.Cell.Text.Font.Name, _
                                            Info.InputArray.Edit.EditText.Heading.Cell.Text.Font.Size, _
                                            Info.InputArray.Edit.EditText.Heading.Cell.Text.Font.Bold, _
                                            Info.InputArray.Edit.EditText.Heading.Cell.Text.Font.Italic, _
                                            Info.InputArray.Edit.EditText.Heading.Cell.Text.Font.Strikeout, _
                                            Info.InputArray.Edit.EditText.Heading.Cell.Text.VerticalAlignment, _
                                            Info.InputArray.Edit.EditText.Heading.Cell.Text.HorizontalAlignment, _
                                            "", "", "", False, False, "", "", "")
                        cData.Operation.Settings(0, False, Nothing)
                        Info.InputArray.Edit.Array.SetCell(rowIdx, colIdx, cData)
                    End If

                    ' Only the first selection template, Column(0) and Cell(0), is used. Column
                    ' and Cell must each contain at least one entry whenever Column is present.
                    If Not IsNothing(Info.InputArray.Edit.EditText.Selection.Column) Then
                        ' Copy selection column object to the Edit array
                        colIdx += 1
                        ' The column slot is fixed at 1.
                        Info.InputArray.Edit.Array.SetColumn(1, Info.InputArray.Edit.EditText.Selection.Column(0))
                        ' Need to create CellStruct object so it can be used in this application
                        Dim cData As New InfoStruct.SpreadSheetStruct.CellStruct
                        cData.Settings(InfoStruct.Categories.Selection, _
                                       Info.InputArray.Edit.EditText.Selection.Cell(0).Type, _
                                       Info.InputArray.Edit.EditText.Selection.Cell(0).BackColor, _
                                       Info.InputArray.Edit.EditText.Selection.Cell(0).ForeColor, _
                                       Info.InputArray.Edit.EditText.Selection.Cell(0).RowSpan, _
                                       Info.InputArray.Edit.EditText.Selection.Cell(0).ColumnSpan, _
                                       Info.InputArray.Edit.EditText.Selection.Cell(0).Note, _
                                       Info.InputArray.Edit.EditText.Selection.Cell(0).Locked, _
                                       Info.InputArray.Edit.EditText.Selection.Cell(0).HasError, _
                                       Info.InputArray.Edit.EditText.Selection.Cell(0).ErrorMsg, _
                                       "Red", _
                                       False, False, False)
                        cData.Text.Settings(Info.InputArray.Edit.EditText.Selection.Cell(0).Text.Font.Name, _
                                            Info.InputArray.Edit.EditText.Selection.Cell(0).Text.Font.Size, _
                                            Info.InputArray.Edit.EditText.Selection.Cell(0).Text.Font.Bold, _
                                            Info.InputArray.Edit.EditText.Selection.Cell(0).Text.Font.Italic, _
                                            Info.InputArray.Edit.EditText.Selection.Cell(0).Text.Font.Strikeout, _
                                            Info.InputArray.Edit.EditText.Selection.Cell(0).Text.VerticalAlignment, _
                                            Info.InputArray.Edit.EditText.Selection.Cell(0).Text.HorizontalAlignment, _
                                            "", "", "", False, False, "", "", "")
                        cData.Browse.Settings(Info.InputArray.Edit.EditText.Selection.Cell(0).Browse.Type, _
                                              Info.InputArray.Edit.EditText.Selection.Cell(0).Browse.Title, _
                                              Info.InputArray.Edit.EditText.Selection.Cell(0).Browse.Filename, _
                                              Info.InputArray.Edit.EditText.Selection.Cell(0).Browse.InitialDirectory, _
                                              Info.InputArray.Edit.EditText.Selection.Cell(0).Browse.Filter, _
                                              Info.InputArray.Edit.EditText.Selection.Cell(0).Browse.CheckFileExists, _
                                              Info.InputArray.Edit.EditText.Selection.Cell(0).Browse.Multiselect)
                        cData.Operation.Settings(0, False, Nothing)
                        Info.InputArray.Edit.Array.SetCell(rowIdx, colIdx, cData)
                    End If

                    ' Continue with description
                    If Not IsNothing(Info.InputArray.Edit.EditText.Description.Column) Then
                        colIdx += 1
                        ' The description column is fixed at slot 2, independent of colIdx.
                        Info.InputArray.Edit.Array.SetColumn(2, Info.InputArray.Edit.EditText.Description.Column)
                        ' Need to create CellStruct object so it can be used in this application
                        Dim cData As New InfoStruct.SpreadSheetStruct.CellStruct
                        cData.Settings(InfoStruct.Categories.Description, _
                                       Info.InputArray.Edit.EditText.Description.Cell.Type, _
                                       Info.InputArray.Edit.EditText.Description.Cell.BackColor, _
                                       Info.InputArray.Edit.EditText.Description.Cell.ForeColor, _
                                       Info.InputArray.Edit.EditText.Description.Cell.RowSpan, _
                                       Info.InputArray.Edit.EditText.Description.Cell.ColumnSpan, _
                                       Info.InputArray.Edit.EditText.Description.Cell.Note, _
                                       Info.InputArray.Edit.EditText.Description.Cell.Locked, _
                                       Info.InputArray.Edit.EditText.Description.Cell.HasError, _
                                       Info.InputArray.Edit.EditText.Description.Cell.ErrorMsg, _
                                       "Red", _
                                       False, False, False)
                        cData.Text.Settings(Info.InputArray.Edit.EditText.Description.Cell.Text.Font.Name, _
                                            Info.InputArray.Edit.EditText.Description.Cell.Text.Font.Size, _
                                            Info.InputArray.Edit.EditText.Description.Cell.Text.Font.Bold, _
                                            Info.InputArray.Edit.EditText.Description.Cell.Text.Font.Italic, _
                                            Info.InputArray.Edit.EditText.Description.Cell.Text.Font.Strikeout, _
                                            Info.InputArray.Edit.EditText.Description.Cell.Text.VerticalAlignment, _
                                            Info.InputArray.Edit.EditText.Description.Cell.Text.HorizontalAlignment, _
                                            "", "", "", False, False, "", "", "")
                        cData.Operation.Settings(0, False, Nothing)
                        Info.InputArray.Edit.Array.SetCell(rowIdx, colIdx, cData)
                    End If
                    ' This runs after all template cells of rowIdx are set, and before the
                    ' modified colour is applied.
                    SetupEditSpreadRow_Invoke(rowIdx)

                    ' To change the cell color if cell data was modified so that the User can tell.
                    For colIndex As Integer = 0 To Info.InputArray.Edit.Array.Columns.Length - 1
                        ' This applies the same per-cell marking as the multiple-selection branch.
                        EditSpread.Sheets(0).Cells(rowIdx, colIndex).BackColor = TesterParameters.SpreadSheetModified
                        Info.InputArray.Edit.Array.Cells(rowIdx, colIndex).isModifiedByUser = True
                    Next

                    ' Mark new row as modified by the user and thus cannot be reverted to the original 
                    ' version.
                    Info.InputArray.Edit.Array.isModifiedByUser = True

                    ' Mark new row as not able to be reverted to the original version.
                    Info.InputArray.Edit.Array.isNOTallowedtoRevert = True
                    ' *****************************************
                    ' *****************************************
                    ' Handle adding minimum # of selections
                    ' *****************************************
                    ' *****************************************
                Else
                    ' This branch is reached only when UseSelections is True and no
                    ' multiple-selection template was found. AutoRowValidFlg affects where the row
                    ' goes, never which templates are used.
                    Dim colIdx As Integer = -1
                    ' A new CellStruct is created for each cell before use. This ensures no cell
                    ' starts from another cell's settings.
                    Dim cData As InfoStruct.SpreadSheetStruct.CellStruct
                    ' Not adding UseEqual information so we are dealing with a UseEqual row type
                    '*******************
                    ' Start with heading
                    '*******************
                    If Not IsNothing(Info.InputArray.Edit.EditTextWithEqual.Heading.Column) Then
                        colIdx += 1
                        Info.InputArray.Edit.Array.SetColumn(colIdx, Info.InputArray.Edit.EditTextWithEqual.Heading.Column)
                        ' Need to create CellStruct object so it can be used in this application
                        cData = New InfoStruct.SpreadSheetStruct.CellStruct
                        cData.Settings(InfoStruct.Categories.Heading, _
                                       Info.InputArray.Edit.EditTextWithEqual.Heading.Cell.Type, _
                                       Info.InputArray.Edit.EditTextWithEqual.Heading.Cell.BackColor, _
                                       Info.InputArray.Edit.EditTextWithEqual.Heading.Cell.ForeColor, _
                                       Info.InputArray.Edit.EditTextWithEqual.Heading.Cell.RowSpan, _
                                       Info.InputArray.Edit.EditTextWithEqual.Heading.Cell.ColumnSpan, _
                                       Info.InputArray.Edit.EditTextWithEqual.Heading.Cell.Note, _
                                       Info.InputArray.Edit.EditTextWithEqual.Heading.Cell.Locked, _
                                       Info.InputArray.Edit.EditTextWithEqual.Heading.Cell.HasError, _
                                       Info.InputArray.Edit.EditTextWithEqual.Heading.Cell.ErrorMsg, _
                                       "Red", _
                                       False, False, False)
                        ' The number counts down across the loop and stays above every earlier
                        ' number. Example: with EditTextWithEqualItemsAddedCnt = 2 and
                        ' NumberOfRows = 3, the rows get 5, 4 and 3 for i = 1, 2, 3, and the
                        ' counter then becomes 5.
                        cData.Text.Settings(Info.InputArray.Edit.EditTextWithEqual.Heading.Cell.Text.Font.Name, _
                                            Info.InputArray.Edit.EditTextWithEqual.Heading.Cell.Text.Font.Size, _
                                            Info.InputArray.Edit.EditTextWithEqual.Heading.Cell.Text.Font.Bold, _
                                            Info.InputArray.Edit.EditTextWithEqual.Heading.Cell.Text.Font.Italic, _
                                            Info.InputArray.Edit.EditTextWithEqual.Heading.Cell.Text.Font.Strikeout, _
                                            Info.InputArray.Edit.EditTextWithEqual.Heading.Cell.Text.VerticalAlignment, _
                                            Info.InputArray.Edit.EditTextWithEqual.Heading.Cell.Text.HorizontalAlignment, _
                                            "Heading" & (Info.InputArray.Edit.EditTextWithEqualItemsAddedCnt + (NumberOfRows - i) + 1).ToString, _
                                            "", "", False, False, "", "", "")
                        cData.Operation.Settings(0, False, Nothing)
                        Info.InputArray.Edit.Array.SetCell(rowIdx, colIdx, cData)

                        ' Any one of heading, selection or description is enough to advance the
                        ' counter after the loop.
                        AddingDescriptionRowFlg = True
                    End If


                    If Not IsNothing(Info.InputArray.Edit.EditTextWithEqual.Selection.Column) Then
                        ' Copy selection column object to the Edit array
                        colIdx += 1
                        ' The column slot is fixed at 1, as in the EditText branch.
                        Info.InputArray.Edit.Array.SetColumn(1, Info.InputArray.Edit.EditTextWithEqual.Selection.Column(0))
                        ' Need to create CellStruct object so it can be used in this application
                        cData = New InfoStruct.SpreadSheetStruct.CellStruct
                        cData.Settings(InfoStruct.Categories.Selection, _
                                       Info.InputArray.Edit.EditTextWithEqual.Selection.Cell(0).Type, _
                                       Info.InputArray.Edit.EditTextWithEqual.Selection.Cell(0).BackColor, _
                                       Info.InputArray.Edit.EditTextWithEqual.Selection.Cell(0).ForeColor, _
                                       Info.InputArray.Edit.EditTextWithEqual.Selection.Cell(0).RowSpan, _
                                       Info.InputArray.Edit.EditTextWithEqual.Selection.Cell(0).ColumnSpan, _
                                       Info.InputArray.Edit.EditTextWithEqual.Selection.Cell(0).Note, _
                                       Info.InputArray.Edit.EditTextWithEqual.Selection.Cell(0).Locked, _
                                       Info.InputArray.Edit.EditTextWithEqual.Selection.Cell(0).HasError, _
                                       Info.InputArray.Edit.EditTextWithEqual.Selection.Cell(0).ErrorMsg, _
                                       "Red", _
                                       False, False, False)
                        ' Selection text uses the same number as the heading in this row, so each
                        ' heading and selection pair shares one index.
                        cData.Text.Settings(Info.InputArray.Edit.EditTextWithEqual.Selection.Cell(0).Text.Font.Name, _
                                            Info.InputArray.Edit.EditTextWithEqual.Selection.Cell(0).Text.Font.Size, _
                                            Info.InputArray.Edit.EditTextWithEqual.Selection.Cell(0).Text.Font.Bold, _
                                            Info.InputArray.Edit.EditTextWithEqual.Selection.Cell(0).Text.Font.Italic, _
                                            Info.InputArray.Edit.EditTextWithEqual.Selection.Cell(0).Text.Font.Strikeout, _
                                            Info.InputArray.Edit.EditTextWithEqual.Selection.Cell(0).Text.VerticalAlignment, _
                                            Info.InputArray.Edit.EditTextWithEqual.Selection.Cell(0).Text.HorizontalAlignment, _
                                            "Unknown" & (Info.InputArray.Edit.EditTextWithEqualItemsAddedCnt + (NumberOfRows - i) + 1).ToString, _
                                            "", "", False, False, "", "", "")
                        cData.Browse.Settings(Info.InputArray.Edit.EditTextWithEqual.Selection.Cell(0).Browse.Type, _
                                              Info.InputArray.Edit.EditTextWithEqual.Selection.Cell(0).Browse.Title, _
                                              Info.InputArray.Edit.EditTextWithEqual.Selection.Cell(0).Browse.Filename, _
                                              Info.InputArray.Edit.EditTextWithEqual.Selection.Cell(0).Browse.InitialDirectory, _
                                              Info.InputArray.Edit.EditTextWithEqual.Selection.Cell(0).Browse.Filter, _
                                              Info.InputArray.Edit.EditTextWithEqual.Selection.Cell(0).Browse.CheckFileExists, _
                                              Info.InputArray.Edit.EditTextWithEqual.Selection.Cell(0).Browse.Multiselect)
                        cData.Operation.Settings(0, False, Nothing)
                        Info.InputArray.Edit.Array.SetCell(rowIdx, colIdx, cData)

                        ' Setting the flag again here has the same effect. It only records that
                        ' some equal template was present.
                        AddingDescriptionRowFlg = True
                    End If

                    ' Continue with description
                    If Not IsNothing(Info.InputArray.Edit.EditTextWithEqual.Description.Column) Then
                        colIdx += 1
                        ' The description column is fixed at slot 2.
                        Info.InputArray.Edit.Array.SetColumn(2, Info.InputArray.Edit.EditTextWithEqual.Description.Column)
                        ' Need to create CellStruct object so it can be used in this application
                        cData = New InfoStruct.SpreadSheetStruct.CellStruct
                        cData.Settings(InfoStruct.Categories.Description, _
                                       Info.InputArray.Edit.EditTextWithEqual.Description.Cell.Type, _
                                       Info.InputArray.Edit.EditTextWithEqual.Description.Cell.BackColor, _
                                       Info.InputArray.Edit.EditTextWithEqual.Description.Cell.ForeColor, _
                                       Info.InputArray.Edit.EditTextWithEqual.Description.Cell.RowSpan, _
                                       Info.InputArray.Edit.EditTextWithEqual.Description.Cell.ColumnSpan, _
                                       Info.InputArray.Edit.EditTextWithEqual.Description.Cell.Note, _
                                       Info.InputArray.Edit.EditTextWithEqual.Description.Cell.Locked, _
                                       Info.InputArray.Edit.EditTextWithEqual.Description.Cell.HasError, _
                                       Info.InputArray.Edit.EditTextWithEqual.Description.Cell.ErrorMsg, _
                                       "Red", _
                                       False, False, False)
                        ' Every new equal row gets this same unnumbered placeholder description,
                        ' unlike the numbered heading and selection texts.
                        cData.Text.Settings(Info.InputArray.Edit.EditTextWithEqual.Description.Cell.Text.Font.Name, _
                                            Info.InputArray.Edit.EditTextWithEqual.Description.Cell.Text.Font.Size, _
                                            Info.InputArray.Edit.EditTextWithEqual.Description.Cell.Text.Font.Bold, _
                                            Info.InputArray.Edit.EditTextWithEqual.Description.Cell.Text.Font.Italic, _
                                            Info.InputArray.Edit.EditTextWithEqual.Description.Cell.Text.Font.Strikeout, _
                                            Info.InputArray.Edit.EditTextWithEqual.Description.Cell.Text.VerticalAlignment, _
                                            Info.InputArray.Edit.EditTextWithEqual.Description.Cell.Text.HorizontalAlignment, _
                                            ";Description information is missing", _
                                            "", "", False, False, "", "", "")
                        cData.Operation.Settings(0, False, Nothing)
                        Info.InputArray.Edit.Array.SetCell(rowIdx, colIdx, cData)

                        AddingDescriptionRowFlg = True
                    End If

                    ' This runs after the heading, selection and description cells are in place
                    ' for rowIdx.
                    SetupEditSpreadRow_Invoke(rowIdx)

                    ' To change the cell color if cell data was modified so that the User can tell.
                    For colIndex As Integer = 0 To Info.InputArray.Edit.Array.Columns.Length - 1
                        ' The modified colour and per-cell flags are applied to every column of
                        ' the new row.
                        EditSpread.Sheets(0).Cells(rowIdx, colIndex).BackColor = TesterParameters.SpreadSheetModified
                        Info.InputArray.Edit.Array.Cells(rowIdx, colIndex).isModifiedByUser = True
                    Next

                    ' Mark new row as modified by the user and thus cannot be reverted to the original 
                    ' version.
                    Info.InputArray.Edit.Array.isModifiedByUser = True

                    ' Mark new row as not able to be reverted to the original version.
                    Info.InputArray.Edit.Array.isNOTallowedtoRevert = True
                End If
            Next

            ' If a description row needs to be added, then the EditWithEqualItemsAddedCnt needs to be incremented
            ' accordingly
            If AddingDescriptionRowFlg Then
                ' The counter advances by NumberOfRows only after the loop. Numbers computed
                ' inside the loop therefore rely on i, not on this field, to stay unique.
                Info.InputArray.Edit.EditTextWithEqualItemsAddedCnt += NumberOfRows
            End If
            ' This is always True on this path, since nothing inside the loop reports failure.
            Return RowAddedSuccessfullyFlg
        End If
    End Function

#End Region

#End Region

#End Region

End Class
