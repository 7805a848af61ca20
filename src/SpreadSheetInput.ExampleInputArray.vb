' Builds a sample input description for the SpreadSheetInput control, and adds a pipe-delimited
' text editor dialog and two event handlers. ExampleInputArray fills an
' InfoStruct.InputArrayStruct in order: the message text, a one-column array of control buttons,
' an edit array of labelled rows that each end in a note column, and the row templates used for
' inserted rows. Each cell is placed the same way. The code moves the array's ActiveRowIdx and
' ActiveColumnIdx, calls Array.Settings again with those indices plus one, and then calls SetRow,
' SetColumn or SetCell with -1. EditCellInTextEditor is shared and works only through the
' TextEditor form. The Leave handler copies the text of the tracked cell from EditSpread back into
' Info.InputArray.
Option Explicit On
Option Strict On

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellAction
Imports System
Imports System.IO.StringReader
Imports System.Windows.Forms
Imports System.Drawing



Partial Public Class SpreadSheetInput
    Inherits UserControl

    ''' <summary>
    ''' Takes no input and builds a new InputArrayStruct on every call. Traced to the end, the
    ''' control array holds three rows in one column (Ok, Cancel, Revert). The edit array holds six
    ''' rows, 0 to 5, by four columns, 0 to 3, so the last Settings call on it receives 6 and 4. In
    ''' every edit row, column 0 holds the first cell and column 3 holds the note.
    ''' </summary>
    Public Function ExampleInputArray() As InfoStruct.InputArrayStruct
        'Define a Test Array
        Dim InputArray As New InfoStruct.InputArrayStruct
        ' Row, Column and Cell are working builders reused for every entry. Each is set up with
        ' Settings calls just before it is handed to SetRow, SetColumn or SetCell, so the Settings
        ' calls made before each Set call decide what gets stored.
        Dim Row As New InfoStruct.SpreadSheetStruct.RowStruct
        Dim Column As New InfoStruct.SpreadSheetStruct.ColumnStruct
        Dim Cell As New InfoStruct.SpreadSheetStruct.CellStruct
        InputArray.Initialize()
        ' Colors are passed as names: Color.White.Name is the string "White". Every back and fore
        ' color below is given the same way.
        InputArray.Message.Settings(True, 100, SizeType.Absolute, Color.White.Name, Color.Black.Name, True)
        InputArray.Message.Text.Settings("Microsoft Sans Serif", 12, True, False, False, "This is a test Message to display information to the user")
        ' The control area is given 135 with SizeType.Absolute, the same size the edit area gets
        ' further down.
        InputArray.Controls.Settings(True, 135, SizeType.Absolute, 1.0F, 2, 2)

        ' The first call passes True and zero sizes before any index is set. Every later call on
        ' this array passes False with the active indices plus one.
        InputArray.Controls.Array.Settings(True, 0, 0, 0, 0, False, Nothing)
        InputArray.Controls.Array.ActiveRowIdx = 0
        InputArray.Controls.Array.ActiveColumnIdx = 0
        ' With both indices at 0 this passes 1 and 1, so the counts already include the position
        ' that SetRow, SetColumn and SetCell fill next.
        InputArray.Controls.Array.Settings(False, InputArray.Controls.Array.ActiveRowIdx + 1, InputArray.Controls.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        Row.Settings(24)
        ' SetRow and SetColumn take -1 here and throughout, so the position comes from
        ' ActiveRowIdx and ActiveColumnIdx. Row.Settings(24) and Column.Settings(120) are the only
        ' sizes used in the file.
        InputArray.Controls.Array.SetRow(-1, Row)
        Column.Settings(120)
        InputArray.Controls.Array.SetColumn(-1, Column)

        'Add the OK Cell
        Cell.Settings(InfoStruct.Categories.None, InfoStruct.CellTypes.Button, Color.Yellow.Name, Color.Red.Name, 1, 1, "", False, False, "", "Red", False, False, False)
        Cell.Text.Settings("Microsoft Sans Serif", 8.25, False, False, False, 2, 1, "Ok", "", "", False, False, "", "", "")
        Cell.Operation.Settings(InfoStruct.SpreadSheetStruct.CellStruct.OperationStruct.OperationTypes.OK, True, Nothing)
        InputArray.Controls.Array.SetCell(-1, -1, Cell)

        'Add  the cancel Cell
        InputArray.Controls.Array.ActiveRowIdx += 1
        ' The buttons stack downward. The row moves to 1 and the column goes back to 0, so
        ' Settings receives 2 and 1.
        InputArray.Controls.Array.ActiveColumnIdx = 0
        InputArray.Controls.Array.Settings(False, InputArray.Controls.Array.ActiveRowIdx + 1, InputArray.Controls.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        ' Row still holds the 24 from above, so this row gets the same size without another
        ' Row.Settings call.
        InputArray.Controls.Array.SetRow(-1, Row)
        Cell.Settings(InfoStruct.Categories.None, InfoStruct.CellTypes.Button, Color.White.Name, Color.Black.Name, 1, 1, "", False, False, "", "Red", False, False, False)
        Cell.Text.Settings("Microsoft Sans Serif", 8.25, False, False, False, 2, 1, "Cancel", "", "", False, False, "", "", "")
        Cell.Operation.Settings(InfoStruct.SpreadSheetStruct.CellStruct.OperationStruct.OperationTypes.Cancel, True, Nothing)
        InputArray.Controls.Array.SetCell(-1, -1, Cell)

        'Add  the Revert Cell
        InputArray.Controls.Array.ActiveRowIdx += 1
        InputArray.Controls.Array.ActiveColumnIdx = 0
        ' Third button row: the row index is now 2, so Settings receives 3 and 1.
        InputArray.Controls.Array.Settings(False, InputArray.Controls.Array.ActiveRowIdx + 1, InputArray.Controls.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        InputArray.Controls.Array.SetRow(-1, Row)
        Cell.Settings(InfoStruct.Categories.None, InfoStruct.CellTypes.Button, Color.White.Name, Color.Black.Name, 1, 1, "", False, False, "", "Red", False, False, False)
        Cell.Text.Settings("Microsoft Sans Serif", 8.25, False, False, False, 2, 1, "Revert", "", "", False, False, "", "", "")
        ' Revert passes False as the second operation argument, where Ok and Cancel pass True.
        Cell.Operation.Settings(InfoStruct.SpreadSheetStruct.CellStruct.OperationStruct.OperationTypes.Revert, False, Nothing)
        InputArray.Controls.Array.SetCell(-1, -1, Cell)

        'Edit Area Properties
        InputArray.Edit.Settings(True, 135, SizeType.Absolute, 1.0F, 0, 1)
        ' Same opening sequence as the control array: True with zero sizes, both indices set to 0,
        ' then 1 and 1.
        InputArray.Edit.Array.Settings(True, 0, 0, 0, 0, False, Nothing)
        InputArray.Edit.Array.ActiveRowIdx = 0
        InputArray.Edit.Array.ActiveColumnIdx = 0
        InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        Row.Settings(24)
        InputArray.Edit.Array.SetRow(-1, Row)
        Column.Settings(120)
        InputArray.Edit.Array.SetColumn(-1, Column)

        ' Label and note cells pass True as the eighth Cell.Settings argument, and editable cells
        ' pass False. This first cell also reuses the Ok button's Yellow-on-Red colors.
        Cell.Settings(InfoStruct.Categories.None, InfoStruct.CellTypes.Text, Color.Yellow.Name, Color.Red.Name, 1, 1, "", True, False, "", "Red", False, False, False)

        Cell.Text.Settings("Microsoft Sans Serif", 8.25, False, False, False, 2, 1, "ShowMessageText", "", "", False, False, "", "", "")
        Cell.Operation.Settings(0, False, Nothing)
        InputArray.Edit.Array.SetCell(-1, -1, Cell)

        InputArray.Edit.Array.ActiveColumnIdx += 1
        InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        Column.Settings(120)
        InputArray.Edit.Array.SetColumn(-1, Column)
        Cell.Settings(InfoStruct.Categories.None, InfoStruct.CellTypes.DropDown, Color.White.Name, Color.Black.Name, 1, 1, "", False, False, "", "Red", False, False, False)
        ' A drop-down's choices are one pipe-separated string, here "True|False", with "False" as
        ' the shown value.
        Cell.Text.Settings("Microsoft Sans Serif", 8.25, False, False, False, 2, 1, "False", "", "True|False", False, False, "", "", "")
        Cell.Operation.Settings(0, False, Nothing)
        InputArray.Edit.Array.SetCell(-1, -1, Cell)

        'Add column for filler
        InputArray.Edit.Array.ActiveColumnIdx += 1
        ' Columns 2 and 3 get a width entry but no cell until the note below, so row 0 has nothing
        ' at column 2.
        InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        Column.Settings(120)
        InputArray.Edit.Array.SetColumn(-1, Column)

        'Add column for second filler
        InputArray.Edit.Array.ActiveColumnIdx += 1
        InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        Column.Settings(120)
        InputArray.Edit.Array.SetColumn(-1, Column)

        'Add a text note
        Cell.Settings(InfoStruct.Categories.None, InfoStruct.CellTypes.Text, Color.White.Name, Color.Black.Name, 1, 1, "Note this is a note", True, False, "", "Red", False, False, False)
        ' The column is now 3, so this note sits in the last column. Every later row moves to
        ' column 3 before writing its note, so all notes line up.
        Cell.Text.Settings("Microsoft Sans Serif", 8.25, False, False, False, 2, 1, "Description of Item", "", "", False, False, "", "", "")
        Cell.Operation.Settings(0, False, Nothing)
        InputArray.Edit.Array.SetCell(-1, -1, Cell)

        'First Edit Row
        InputArray.Edit.Array.ActiveRowIdx += 1
        ' Each new edit row increments ActiveRowIdx and resets the column to 0. SetColumn is still
        ' called at column 0 and repeats the 120 width already set there.
        InputArray.Edit.Array.ActiveColumnIdx = 0
        InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        InputArray.Edit.Array.SetRow(-1, Row)
        Column.Settings(120)
        InputArray.Edit.Array.SetColumn(-1, Column)

        Cell.Settings(InfoStruct.Categories.None, InfoStruct.CellTypes.Text, Color.White.Name, Color.Black.Name, 1, 1, "", True, False, "", "Red", False, False, False)
        Cell.Text.Settings("Microsoft Sans Serif", 8.25, False, False, False, 2, 1, "Number Of Power Supplies:", "", "", False, False, "", "", "")
        Cell.Operation.Settings(0, False, Nothing)
        InputArray.Edit.Array.SetCell(-1, -1, Cell)

        'Add Edit Category Cells
        InputArray.Edit.Array.ActiveColumnIdx += 1
        InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        Column.Settings(120)
        InputArray.Edit.Array.SetColumn(-1, Column)

        'Add Number of Power Supplies  Cells
        Cell.Settings(InfoStruct.Categories.None, InfoStruct.CellTypes.Text, Color.White.Name, Color.Black.Name, 1, 1, "", False, False, "", "Red", False, False, False)
        ' The value "5" is stored with two True flags and the strings "0" and "8". This is the
        ' only cell in the file that sets those arguments.
        Cell.Text.Settings("Microsoft Sans Serif", 8.25, False, False, False, 2, 1, "5", "", "", True, True, "0", "8", "")
        Cell.Operation.Settings(0, False, Nothing)
        InputArray.Edit.Array.SetCell(-1, -1, Cell)

        ' Column 2 stays empty in this row, as it does in row 0.
        InputArray.Edit.Array.ActiveColumnIdx += 1
        InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        Column.Settings(120)
        InputArray.Edit.Array.SetColumn(-1, Column)

        'Terminal Column
        InputArray.Edit.Array.ActiveColumnIdx += 1
        InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        Column.Settings(120)
        InputArray.Edit.Array.SetColumn(-1, Column)

        Cell.Settings(InfoStruct.Categories.None, InfoStruct.CellTypes.Text, Color.White.Name, Color.Black.Name, 1, 1, "Note this is a note", True, False, "", "Red", False, False, False)
        Cell.Text.Settings("Microsoft Sans Serif", 8.25, False, False, False, 2, 1, "The Number of Power Supplies in the System", "", "", False, False, "", "", "")
        Cell.Operation.Settings(0, False, Nothing)
        InputArray.Edit.Array.SetCell(-1, -1, Cell)

        'Second Edit Row
        'Add Edit Category Cells
        InputArray.Edit.Array.ActiveRowIdx += 1
        InputArray.Edit.Array.ActiveColumnIdx = 0
        InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        InputArray.Edit.Array.SetRow(-1, Row)
        Column.Settings(120)
        InputArray.Edit.Array.SetColumn(-1, Column)

        Cell.Settings(InfoStruct.Categories.None, InfoStruct.CellTypes.Text, Color.White.Name, Color.Black.Name, 1, 1, "", True, False, "", "Red", False, False, False)
        Cell.Text.Settings("Microsoft Sans Serif", 8.25, False, False, False, 2, 1, "Power Supplies Enabled:", "", "", False, False, "", "", "")
        Cell.Operation.Settings(0, False, Nothing)
        InputArray.Edit.Array.SetCell(-1, -1, Cell)

        'Add Edit Category Cells
        InputArray.Edit.Array.ActiveColumnIdx += 1
        InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        Column.Settings(120)
        InputArray.Edit.Array.SetColumn(-1, Column)

        Cell.Settings(InfoStruct.Categories.None, InfoStruct.CellTypes.Button, Color.White.Name, Color.Black.Name, 1, 1, "", False, False, "", "Red", False, False, False)
        ' This is a Button-type cell carrying the pipe-separated list "Enabled|Disabled" with
        ' "Disabled" as its value, unlike the DropDown type used for "True|False".
        Cell.Text.Settings("Microsoft Sans Serif", 8.25, False, False, False, 2, 1, "Disabled", "", "Enabled|Disabled", False, False, "", "", "")
        Cell.Operation.Settings(0, False, Nothing)
        InputArray.Edit.Array.SetCell(-1, -1, Cell)

        InputArray.Edit.Array.ActiveColumnIdx += 1
        InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        Column.Settings(120)
        InputArray.Edit.Array.SetColumn(-1, Column)

        'Terminal Column
        InputArray.Edit.Array.ActiveColumnIdx += 1
        InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        Column.Settings(120)
        InputArray.Edit.Array.SetColumn(-1, Column)

        'Add a text note
        Cell.Settings(InfoStruct.Categories.None, InfoStruct.CellTypes.Text, Color.White.Name, Color.Black.Name, 1, 1, "Note this is a new note", True, False, "", "Red", False, False, False)
        Cell.Text.Settings("Microsoft Sans Serif", 8.25, False, False, False, 2, 1, "Select to Enable and Disable the Power Supply", "", "", False, False, "", "", "")
        Cell.Operation.Settings(0, False, Nothing)
        InputArray.Edit.Array.SetCell(-1, -1, Cell)

        '**********************************************************************
        ' Demo of File/Directory selection
        '**********************************************************************
        'Third Edit Row  Add Edit Cells
        InputArray.Edit.Array.ActiveRowIdx += 1
        InputArray.Edit.Array.ActiveColumnIdx = 0
        InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        InputArray.Edit.Array.SetRow(-1, Row)
        Column.Settings(120)
        InputArray.Edit.Array.SetColumn(-1, Column)

        Cell.Settings(InfoStruct.Categories.None, InfoStruct.CellTypes.Text, Color.White.Name, Color.Black.Name, 1, 1, "", True, False, "", "Red", False, False, False)
        Cell.Text.Settings("Microsoft Sans Serif", 8.25, False, False, False, 2, 1, "Filename:", "", "", False, False, "", "", "")
        Cell.Operation.Settings(0, False, Nothing)
        InputArray.Edit.Array.SetCell(-1, -1, Cell)

        'Add Edit File Selecton
        InputArray.Edit.Array.ActiveColumnIdx += 1
        InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        Column.Settings(120)
        InputArray.Edit.Array.SetColumn(-1, Column)
        Cell.Settings(InfoStruct.Categories.None, InfoStruct.CellTypes.BrowseButton, Color.White.Name, Color.Black.Name, 1, 1, "", False, False, "", "Red", False, False, False)
        ' "INI (*.ini)|*.ini" follows the OpenFileDialog filter form: a description and a pattern
        ' separated by a pipe, which limits the choice to .ini files. "abc.ini" sits beside it,
        ' and the second argument is left at its default.
        Cell.Browse.Settings(0, , "abc.ini", "", "INI (*.ini)|*.ini", True, False)
        Cell.Operation.Settings(0, False, Nothing)
        InputArray.Edit.Array.SetCell(-1, -1, Cell)

        'Add Edit Name
        InputArray.Edit.Array.ActiveColumnIdx += 1
        InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        Column.Settings(120)
        InputArray.Edit.Array.SetColumn(-1, Column)

        'Add Edit Text Cells
        Cell.Settings(InfoStruct.Categories.None, InfoStruct.CellTypes.TextRestrictFilename, Color.White.Name, Color.Black.Name, 1, 1, "", False, False, "", "Red", False, False, False)
        Cell.Text.Settings("Microsoft Sans Serif", 8.25, False, False, False, 2, 1, "", "", "", False, False, "", "", "")
        Cell.Operation.Settings(0, False, Nothing)
        InputArray.Edit.Array.SetCell(-1, -1, Cell)

        InputArray.Edit.Array.ActiveColumnIdx += 1
        InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        Column.Settings(120)
        InputArray.Edit.Array.SetColumn(-1, Column)


        'Add a text note
        Cell.Settings(InfoStruct.Categories.None, InfoStruct.CellTypes.Text, Color.White.Name, Color.Black.Name, 1, 1, "note for the Filename", True, False, "", "Red", False, False, False)
        Cell.Text.Settings("Microsoft Sans Serif", 8.25, False, False, False, 2, 1, "Select the Filename", "", "", False, False, "", "", "")
        Cell.Operation.Settings(0, False, Nothing)
        InputArray.Edit.Array.SetCell(-1, -1, Cell)

        '**********************************************************************
        ' Demo of Color Selection
        '**********************************************************************
        'Next Edit Row  Add Edit Cells
        InputArray.Edit.Array.ActiveRowIdx += 1
        InputArray.Edit.Array.ActiveColumnIdx = 0
        InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        InputArray.Edit.Array.SetRow(-1, Row)
        Column.Settings(120)
        InputArray.Edit.Array.SetColumn(-1, Column)

        Cell.Settings(InfoStruct.Categories.None, InfoStruct.CellTypes.Text, Color.White.Name, Color.Black.Name, 1, 1, "", True, False, "", "Red", False, False, False)
        Cell.Text.Settings("Microsoft Sans Serif", 8.25, False, False, False, 2, 1, "Choose Color:", "", "", False, False, "", "", "")
        Cell.Operation.Settings(0, False, Nothing)
        InputArray.Edit.Array.SetCell(-1, -1, Cell)

        InputArray.Edit.Array.ActiveColumnIdx += 1
        InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        Column.Settings(120)
        InputArray.Edit.Array.SetColumn(-1, Column)
        Cell.Settings(InfoStruct.Categories.None, InfoStruct.CellTypes.ColorPicker, Color.White.Name, Color.Black.Name, 1, 1, "", False, False, "", "Red", False, False, False)
        ' The color picker holds a color name, starting at "Red". It uses size 10, where every
        ' other cell uses 8.25.
        Cell.Text.Settings("Microsoft Sans Serif", 10, False, False, False, 2, 1, "Red", "", "", False, False, "", "", "")
        Cell.Operation.Settings(0, False, Nothing)
        InputArray.Edit.Array.SetCell(-1, -1, Cell)

        'Add Edit Name
        InputArray.Edit.Array.ActiveColumnIdx += 1
        InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        Column.Settings(120)
        InputArray.Edit.Array.SetColumn(-1, Column)

        'Add Edit Text Cells
        Cell.Settings(InfoStruct.Categories.None, InfoStruct.CellTypes.TextRestrictFilename, Color.White.Name, Color.Black.Name, 1, 1, "", False, False, "", "Red", False, False, False)
        Cell.Text.Settings("Microsoft Sans Serif", 8.25, False, False, False, 2, 1, "", "", "", False, False, "", "", "")
        Cell.Operation.Settings(0, False, Nothing)
        InputArray.Edit.Array.SetCell(-1, -1, Cell)

        InputArray.Edit.Array.ActiveColumnIdx += 1
        InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        Column.Settings(120)
        InputArray.Edit.Array.SetColumn(-1, Column)

        'Add a text note
        Cell.Settings(InfoStruct.Categories.None, InfoStruct.CellTypes.Text, Color.White.Name, Color.Black.Name, 1, 1, "note for the Filename", True, False, "", "Red", False, False, False)
        Cell.Text.Settings("Microsoft Sans Serif", 8.25, False, False, False, 2, 1, "Select the Color", "", "", False, False, "", "", "")
        Cell.Operation.Settings(0, False, Nothing)
        InputArray.Edit.Array.SetCell(-1, -1, Cell)
        '**********************************************************************
        ' Demo of CheckBox
        '**********************************************************************
        'Next Edit Row  Add Edit Cells
        InputArray.Edit.Array.ActiveRowIdx += 1
        InputArray.Edit.Array.ActiveColumnIdx = 0
        InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        InputArray.Edit.Array.SetRow(-1, Row)
        Column.Settings(120)
        InputArray.Edit.Array.SetColumn(-1, Column)

        ' This checkbox passes 1 and 3 in the fifth and sixth arguments, where every other cell
        ' passes 1 and 1. That matches the three columns skipped next.
        Cell.Settings(InfoStruct.Categories.None, InfoStruct.CellTypes.CheckBox, Color.White.Name, Color.Black.Name, 1, 3, "", False, False, "", "Red", False, False, False)
        Cell.Text.Settings("Microsoft Sans Serif", 8.25, False, False, False, 2, 1, "Continue On Failures", "", "", False, False, "", "", "")
        Cell.Operation.Settings(0, False, Nothing)
        InputArray.Edit.Array.SetCell(-1, -1, Cell)

        'Add Edit Terminal Terminal
        InputArray.Edit.Array.ActiveColumnIdx += 1
        ' The three increments below move the column from 0 to 3 without calling SetColumn or
        ' SetCell. Columns 1 and 2 of this row get no cell, and the note still lands in column 3
        ' with the others.
        InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        'Add Edit Terminal Terminal
        InputArray.Edit.Array.ActiveColumnIdx += 1
        InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        'Add Edit Terminal Terminal
        InputArray.Edit.Array.ActiveColumnIdx += 1
        InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)

        ' After the skip, SetRow runs again for this row, and SetColumn records the 120 width at
        ' column 3.
        InputArray.Edit.Array.SetRow(-1, Row)
        Column.Settings(120)
        InputArray.Edit.Array.SetColumn(-1, Column)

        'Add a text note
        Cell.Settings(InfoStruct.Categories.None, InfoStruct.CellTypes.Text, Color.White.Name, Color.Black.Name, 1, 1, "note for the checkbox", True, False, "", "Red", False, False, False)
        Cell.Text.Settings("Microsoft Sans Serif", 8.25, False, False, False, 2, 1, "Allows the Test to continue when failures occur", "", "", False, False, "", "", "")
        Cell.Operation.Settings(0, False, Nothing)
        InputArray.Edit.Array.SetCell(-1, -1, Cell)


        'Row templates for the inserted rows: a locked heading, an edit cell and a locked description
        Column.Settings(120)
        Cell.Settings(InfoStruct.Categories.None, InfoStruct.CellTypes.Text, Color.White.Name, Color.Black.Name, 1, 1, "", True, False, "", "Red", False, False, False)
        Cell.Text.Settings("Microsoft Sans Serif", 8.25, False, False, False, 2, 1, "", "", "", False, False, "", "", "")
        ' Heading and Description get the same Column and Cell builder state, with True in the
        ' eighth argument. Cell.Settings is called again before Selection, so only the Selection
        ' cell carries False there.
        InputArray.Edit.EditText.Heading.Column = Column
        InputArray.Edit.EditText.Heading.Cell = Cell
        InputArray.Edit.EditText.Description.Column = Column
        InputArray.Edit.EditText.Description.Cell = Cell
        Cell.Settings(InfoStruct.Categories.None, InfoStruct.CellTypes.Text, Color.White.Name, Color.Black.Name, 1, 1, "", False, False, "", "Red", False, False, False)
        ' Selection holds one-element arrays: one Column and one Cell.
        InputArray.Edit.EditText.Selection.Column = {Column}
        InputArray.Edit.EditText.Selection.Cell = {Cell}
        ' EditTextWithEqual takes all three parts straight from EditText, so both templates
        ' describe inserted rows the same way.
        InputArray.Edit.EditTextWithEqual.Heading = InputArray.Edit.EditText.Heading
        InputArray.Edit.EditTextWithEqual.Selection = InputArray.Edit.EditText.Selection
        InputArray.Edit.EditTextWithEqual.Description = InputArray.Edit.EditText.Description

        'End Of Edit Array
        Return InputArray
    End Function
    ''' <summary>
    ''' Shows text in the TextEditor form with each pipe turned into a line break. It returns the
    ''' edited text with line breaks turned back into pipes. EditText comes back unchanged when
    ''' TextReadOnly is True or when the dialog closes with anything but OK. Neither EditText nor
    ''' TitleText may be Nothing, because Replace and Length are called on them. Example: "a|b"
    ''' shows as two lines; adding a line "c" and pressing OK returns "a|b|c".
    ''' </summary>
    Public Shared Function EditCellInTextEditor(EditText As String, TitleText As String, TextReadOnly As Boolean) As String
        Dim ReturnString As String
        ReturnString = EditText
        TextEditor.tbTextEditor.ScrollBars = RichTextBoxScrollBars.ForcedBoth

        ' The caption is "View" or "Edit", chosen by TextReadOnly. " - " and the title are added
        ' only when TitleText is non-empty, so an empty title while editing gives plain "Edit".
        If TitleText.Length = 0 Then
            If TextReadOnly Then
                TextEditor.Text = "View"
            Else
                TextEditor.Text = "Edit"
            End If
        Else
            If TextReadOnly Then
                TextEditor.Text = "View - " & TitleText
            Else
                TextEditor.Text = "Edit - " & TitleText
            End If
        End If

        TextEditor.tbTextEditor.Text = EditText.Replace("|", vbCrLf)
        Dim result As DialogResult
        result = TextEditor.ShowDialog()
        If Not TextReadOnly AndAlso result = DialogResult.OK Then
            ' A RichTextBox returns line breaks as a lone LF, so this CRLF replacement may find
            ' nothing. The next line drops any leftover CR and turns each LF into a pipe, so
            ' Windows and bare-LF breaks both end up pipe-separated.
            ReturnString = TextEditor.tbTextEditor.Text.Replace(vbCrLf, "|")
            ReturnString = ReturnString.Replace(vbCr, "").Replace(vbLf, "|")
        End If
        Return ReturnString
    End Function

    ''' <summary>
    ''' Runs when focus leaves the control. EditMode_Row and EditMode_Column are -1 when no cell is
    ''' tracked. Otherwise the text shown at that position on sheet 0 of EditSpread is written to
    ''' the same cell's Text.Value.Current in Info.InputArray, so the stored value matches what was
    ''' typed.
    ''' </summary>
    Private Sub SpreadSheetInput_Leave(sender As Object, e As EventArgs) Handles Me.Leave
        'folder is leaving the editmode - part of a hack to let the spreadsheet and input array know what is happening
        If Info.EditMode_Row > -1 AndAlso Info.EditMode_Column > -1 Then
            Info.InputArray.Edit.Array.Cells(Info.EditMode_Row, Info.EditMode_Column).Text.Value.Current = EditSpread.Sheets(0).Cells(Info.EditMode_Row, Info.EditMode_Column).Text
        End If
    End Sub
    ''' <summary>
    ''' Hands the whole insert to AddRowEditSpread with False, False and 1. The handler keeps no
    ''' state of its own.
    ''' </summary>
    Private Sub InsertRowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InsertRowToolStripMenuItem.Click
        AddRowEditSpread(False, False, 1)
    End Sub

End Class
