' Declares the nested value types, constant default tables, enums and delegate signatures that the
' SpreadSheetInput user control builds its cell, event and menu state from, plus a focus-frame
' renderer for the FarPoint grid. TextStruct.Settings does most of the work: it takes loosely
' typed optional inputs, converts each one, writes font, alignment, value, array and format state
' onto the structure, and returns a message for every input it could not convert. The Defaults
' structures hold the constants that those optional parameters fall back to.
' EventItemStruct.SetItems records an event's cell and value, and samples the Ctrl and Shift keys
' only when the event is marked valid. ContextMenuItemsStruct.Initialize resets every menu flag,
' and ControlsSpreadIndicator draws a black frame through FarPoint's IFocusIndicatorRenderer.
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports System.ComponentModel
Imports System.Text
Imports System.Windows.Forms

Partial Public Class SpreadSheetInput
  Inherits UserControl

  Partial Public Structure InfoStruct

    Partial Public Structure SpreadSheetStruct

      Partial Public Structure CellStruct

        ''' <summary>
        ''' Initial settings for a cell. Because these are Const, they can be used as
        ''' optional-parameter defaults, which Visual Basic requires to be constant expressions; the
        ''' colors are stored as color names rather than Color values.
        ''' </summary>
        Structure Defaults
          Const Category As Categories = Categories.None
          Const Type As CellTypes = CellTypes.Text
          Const BackColor As String = "White"
          Const ForeColor As String = "Black"
          Const RowSpan As Integer = 1
          Const ColumnSpan As Integer = 1
          Const Note As String = ""
          Const HasError As Boolean = False
          Const ErrorMsg As String = ""
          Const ErrorBackColor As String = "Red"
          Const Locked As Boolean = False
          ''' <summary>
          ''' ReadOnly is a Visual Basic keyword, so this constant carries a leading underscore and
          ''' must be referenced as _ReadOnly.
          ''' </summary>
          Const _ReadOnly As Boolean = False
          Const RaisesEvent As Boolean = False
          Const ErrorOKControlButtonLockout As Boolean = False
        End Structure




        Partial Structure TextStruct

          ''' <summary>
          ''' Defaults that Settings falls back to. The single Value default serves both the
          ''' original value and the edit value, so both start out empty.
          ''' </summary>
          Structure Defaults
            Const fontname As String = "Microsoft Sans Serif"
            Const fontsize As Single = 8.25
            Const isBold As Boolean = False
            Const isItalic As Boolean = False
            Const isStrikeout As Boolean = False
            Const FormatStyle As String = ""
            Const VerticalAlignment As CellVerticalAlignment = CellVerticalAlignment.Center
            Const HorizontalAlignment As CellHorizontalAlignment = CellHorizontalAlignment.Left
            Const Value As String = ""
            Const Array As String = ""
            Const isNumericValue As Boolean = False
            Const isInteger As Boolean = False
            Const Min As String = ""
            Const Max As String = ""
          End Structure


          ''' <summary>
          ''' Each Object parameter is converted at run time with CSng, CBool or CInt. When a
          ''' conversion throws, the default stays in place and one message is added to the returned
          ''' list, so an empty list means every input was accepted. Passing Nothing skips
          ''' conversion and keeps the default without any message. Because TextStruct is a
          ''' structure, the writes to Me land only on the instance the call is made on; calling
          ''' Settings on a copy leaves the stored value unchanged.
          ''' </summary>
          Public Function Settings(Optional ByVal ifontname As String = Defaults.fontname,
                                          Optional ByVal ifontsize As Object = Defaults.fontsize,
                                          Optional ByVal iisBold As Object = Defaults.isBold,
                               Optional ByVal iisItalic As Object = Defaults.isItalic,
                               Optional ByVal iisStrikeout As Object = Defaults.isStrikeout,
                               Optional ByVal iVerticalAlignment As Object = Defaults.VerticalAlignment,
                               Optional ByVal iHorizontalAlignment As Object = Defaults.HorizontalAlignment,
                               Optional ByVal iOriginalValue As String = Defaults.Value,
                               Optional ByVal iEditValue As String = Defaults.Value,
                               Optional ByVal iArray As String = Defaults.Array,
                               Optional ByVal iisNumericValue As Object = Defaults.isNumericValue,
                               Optional ByVal iisInteger As Object = Defaults.isInteger,
                               Optional ByVal iMin As String = Defaults.Min,
                               Optional ByVal iMax As String = Defaults.Max,
                               Optional ByVal iFormatStyle As String = Defaults.FormatStyle) As List(Of String)
            ' Collects one message per failed conversion. Its Count also decides whether the row
            ' description is prefixed, which happens only for the first message.
            Dim retList As New List(Of String)
            Dim errMsg As StringBuilder = Nothing


            ' Nothing keeps the built-in font name. Any other value is trimmed, so " Arial "
            ' becomes "Arial", and an empty string is passed on as empty.
            Dim fontname As String = "Microsoft Sans Serif"
            If Not IsNothing(ifontname) Then
              fontname = ifontname.Trim
            End If
            ' CSng accepts numbers and numeric strings, so "10" becomes 10. A string such as "big"
            ' throws, the Catch records it, and fontsize stays at 8.25.
            Dim fontsize As Single = Defaults.fontsize
            If Not IsNothing(ifontsize) Then
              Try
                fontsize = CSng(ifontsize)
              Catch ex As Exception
                errMsg = New StringBuilder
                ' ErrorListRowDescription is prepended only while retList is still empty. If two
                ' inputs fail, the first message carries the description and the second starts
                ' directly with its parameter name.
                If retList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                  errMsg.Append(ErrorListRowDescription)
                End If
                errMsg.Append(NameOf(ifontsize))
                errMsg.Append(": Expected: ")
                errMsg.Append("Single")
                errMsg.Append("; ObjectValue: ")
                errMsg.Append(ifontsize.ToString)
                errMsg.Append(";Defaulted: ")
                errMsg.Append(Defaults.fontsize.ToString)
                ' A failed font size yields a message such as "ifontsize: Expected: Single;
                ' ObjectValue: big;Defaulted: 8.25".
                retList.Add(errMsg.ToString)
              End Try
            End If


            ' CBool takes Boolean values, "True"/"False" strings and numbers, where any nonzero
            ' number gives True. A string such as "yes" throws and leaves isBold False.
            Dim isBold As Boolean = False
            If Not IsNothing(iisBold) Then
              Try
                isBold = CBool(iisBold)
              Catch ex As Exception
                errMsg = New StringBuilder
                If retList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                  errMsg.Append(ErrorListRowDescription)
                End If
                errMsg.Append(NameOf(iisBold))
                errMsg.Append(": Expected: ")
                errMsg.Append("Boolean")
                errMsg.Append("; ObjectValue: ")
                errMsg.Append(iisBold.ToString)
                errMsg.Append(";Defaulted: ")
                errMsg.Append(Defaults.isBold.ToString)
                retList.Add(errMsg.ToString)
              End Try
            End If


            Dim isItalic As Boolean = False
            If Not IsNothing(iisItalic) Then
              Try
                isItalic = CBool(iisItalic)
              Catch ex As Exception
                errMsg = New StringBuilder
                If retList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                  errMsg.Append(ErrorListRowDescription)
                End If
                errMsg.Append(NameOf(iisItalic))
                errMsg.Append(": Expected: ")
                errMsg.Append("Boolean")
                errMsg.Append("; ObjectValue: ")
                errMsg.Append(iisItalic.ToString)
                errMsg.Append(";Defaulted: ")
                errMsg.Append(Defaults.isItalic.ToString)
                retList.Add(errMsg.ToString)
              End Try
            End If


            Dim isStrikeout As Boolean = False
            If Not IsNothing(iisStrikeout) Then
              Try
                isStrikeout = CBool(iisStrikeout)
              Catch ex As Exception
                errMsg = New StringBuilder
                If retList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                  errMsg.Append(ErrorListRowDescription)
                End If
                errMsg.Append(NameOf(iisStrikeout))
                errMsg.Append(": Expected: ")
                errMsg.Append("Boolean")
                errMsg.Append("; ObjectValue: ")
                errMsg.Append(iisStrikeout.ToString)
                errMsg.Append(";Defaulted: ")
                errMsg.Append(Defaults.isStrikeout.ToString)
                retList.Add(errMsg.ToString)
              End Try
            End If

            ' The font is created only after all four font inputs are resolved, so one bad input
            ' still produces a font built from the default for that part and the accepted values
            ' for the rest.
            Me.Font = SpreadSheetInput.CreateFont(fontname, fontsize, isBold, isItalic, isStrikeout)

            ' The field is set to Center before the Try so that a failed conversion leaves Center
            ' in place. Only CInt can throw here; the CType to the enum accepts any integer, so
            ' "2" becomes CInt 2 and is stored as that enum value.
            Me.VerticalAlignment = CellVerticalAlignment.Center
            If Not IsNothing(iVerticalAlignment) Then
              Try
                Me.VerticalAlignment = CType(CInt(iVerticalAlignment), CellVerticalAlignment)
              Catch ex As Exception
                errMsg = New StringBuilder
                If retList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                  errMsg.Append(ErrorListRowDescription)
                End If
                errMsg.Append(NameOf(iVerticalAlignment))
                errMsg.Append(": Expected: ")
                errMsg.Append("Boolean")
                errMsg.Append("; ObjectValue: ")
                errMsg.Append(iVerticalAlignment.ToString)
                errMsg.Append(";Defaulted: ")
                errMsg.Append(Defaults.VerticalAlignment.ToString)
                retList.Add(errMsg.ToString)
              End Try
            End If

            ' Same pattern as vertical alignment: Left is stored first and stays if CInt fails.
            Me.HorizontalAlignment = CellHorizontalAlignment.Left
            If Not IsNothing(iHorizontalAlignment) Then
              Try
                Me.HorizontalAlignment = CType(CInt(iHorizontalAlignment), CellHorizontalAlignment)
              Catch ex As Exception
                errMsg = New StringBuilder
                If retList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                  errMsg.Append(ErrorListRowDescription)
                End If
                errMsg.Append(NameOf(iHorizontalAlignment))
                errMsg.Append(": Expected: ")
                errMsg.Append("Boolean")
                errMsg.Append("; ObjectValue: ")
                errMsg.Append(iHorizontalAlignment.ToString)
                errMsg.Append(";Defaulted: ")
                errMsg.Append(Defaults.HorizontalAlignment.ToString)
                retList.Add(errMsg.ToString)
              End Try
            End If

            ' A Nothing original value becomes an empty string.
            Dim originalValue As String = ""
            If Not IsNothing(iOriginalValue) Then
              Try
                originalValue = iOriginalValue
              Catch ex As Exception
                errMsg = New StringBuilder
                If retList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                  errMsg.Append(ErrorListRowDescription)
                End If
                errMsg.Append(NameOf(iOriginalValue))
                errMsg.Append(": Expected: ")
                errMsg.Append("String")
                errMsg.Append("; StringValue: ")
                errMsg.Append(iOriginalValue)
                errMsg.Append(";Defaulted: ")
                errMsg.Append("")
                retList.Add(errMsg.ToString)
              End Try
            End If

            Dim currentValue As String = ""
            If Not IsNothing(iEditValue) Then
              Try
                currentValue = iEditValue
              Catch ex As Exception
                errMsg = New StringBuilder
                If retList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                  errMsg.Append(ErrorListRowDescription)
                End If
                errMsg.Append(NameOf(iEditValue))
                errMsg.Append(": Expected: ")
                errMsg.Append("String")
                errMsg.Append("; StringValue: ")
                errMsg.Append(iEditValue)
                errMsg.Append(";Defaulted: ")
                errMsg.Append("")
                retList.Add(errMsg.ToString)
              End Try
            End If

            ' An empty edit value falls back to the original. With original "5" and edit "",
            ' Current is "5"; with edit "7", Current is "7".
            Me.Value.Orginal = originalValue
            If Not IsNothing(currentValue) AndAlso currentValue.Length = 0 Then
              Me.Value.Current = originalValue
            ElseIf Not IsNothing(currentValue) Then
              Me.Value.Current = currentValue
            Else
              Me.Value.Current = ""
            End If

            ' The field is cleared before assignment, so a Nothing input on a repeated call wipes
            ' the value left by an earlier call instead of keeping it.
            Me.Array = ""
            If Not IsNothing(iArray) Then
              Try
                Me.Array = iArray
              Catch ex As Exception
                errMsg = New StringBuilder
                If retList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                  errMsg.Append(ErrorListRowDescription)
                End If
                errMsg.Append(NameOf(iArray))
                errMsg.Append(": Expected: ")
                errMsg.Append("String")
                errMsg.Append("; StringValue: ")
                errMsg.Append(iArray)
                errMsg.Append(";Defaulted: ")
                errMsg.Append("")
                retList.Add(errMsg.ToString)
              End Try
            End If


            ' isInteger is parsed before isNumericValue. The order does not matter, because the
            ' override below runs after both are resolved.
            Dim isInteger As Boolean = False
            If Not IsNothing(iisInteger) Then
              Try
                isInteger = CBool(iisInteger)
              Catch ex As Exception
                errMsg = New StringBuilder
                If retList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                  errMsg.Append(ErrorListRowDescription)
                End If
                errMsg.Append(NameOf(iisInteger))
                errMsg.Append(": Expected: ")
                errMsg.Append("Boolean")
                errMsg.Append("; ObjectValue: ")
                errMsg.Append(iisInteger.ToString)
                errMsg.Append(";Defaulted: ")
                errMsg.Append(Defaults.isInteger.ToString)
                retList.Add(errMsg.ToString)
              End Try
            End If

            Dim isNumericValue As Boolean = False
            If Not IsNothing(iisNumericValue) Then
              Try
                isNumericValue = CBool(iisNumericValue)
              Catch ex As Exception
                errMsg = New StringBuilder
                If retList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                  errMsg.Append(ErrorListRowDescription)
                End If
                errMsg.Append(NameOf(iisNumericValue))
                errMsg.Append(": Expected: ")
                errMsg.Append("Boolean")
                errMsg.Append("; ObjectValue: ")
                errMsg.Append(iisNumericValue.ToString)
                errMsg.Append(";Defaulted: ")
                errMsg.Append(Defaults.isNumericValue.ToString)
                retList.Add(errMsg.ToString)
              End Try
            End If

            ' Backward compatible use of .isInteger to indicate isNumeric as well.
            If isInteger Then
              ' With iisInteger True and iisNumericValue False, the value is still treated as
              ' numeric.
              isNumericValue = True
            End If

            Dim FormatStyle As String = ""
            If Not IsNothing(iFormatStyle) Then
              Try
                FormatStyle = iFormatStyle
              Catch ex As Exception
                errMsg = New StringBuilder
                If retList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                  errMsg.Append(ErrorListRowDescription)
                End If
                errMsg.Append(NameOf(iFormatStyle))
                errMsg.Append(": Expected: ")
                errMsg.Append("String")
                errMsg.Append("; StringValue: ")
                errMsg.Append(iFormatStyle)
                errMsg.Append(";Defaulted: ")
                errMsg.Append("")
                retList.Add(errMsg.ToString)
              End Try
            End If

            ' Min and max are not converted or checked; they pass through as strings, and Nothing
            ' becomes "".
            Dim min As String = ""
            If Not IsNothing(iMin) Then
              min = iMin
            End If

            Dim max As String = ""
            If Not IsNothing(iMax) Then
              max = iMax
            End If

            ' FormatStyle receives the format string together with the numeric flags and the
            ' limits, after the isInteger override has been applied.
            Me.FormatStyle.SetItemByFormatStyle(FormatStyle, isInteger, isNumericValue, min, max)

            ' The caller decides what to do with the messages; the structure has already been
            ' updated either way.
            Return retList
          End Function

          ''' <summary>
          ''' Fields written by Settings. Font is rebuilt on every call from the resolved font
          ''' inputs.
          ''' </summary>
          Public Font As Font
          Public VerticalAlignment As CellVerticalAlignment
          Public HorizontalAlignment As CellHorizontalAlignment
          Public Value As ValueStruct
          Public Array As String
          ''' <summary>
          ''' Holds the value as first supplied (Orginal, spelled as it stands) and the current edit
          ''' value that Settings derives from it.
          ''' </summary>
          Public Structure ValueStruct
            Public Orginal As String
            Public Current As String
          End Structure
          Public FormatStyle As FormatStyleStruct

        End Structure

      End Structure

      ''' <summary>
      ''' Start values for spreadsheet-level state: counts and active indices begin at 0, and RowIdx
      ''' and ColumnIdx begin at -1.
      ''' </summary>
      Structure Defaults
        Const Initialize As Boolean = False
        Const RowCount As Integer = 0
        Const ColumnCount As Integer = 0
        Const ActiveRowIdx As Integer = 0
        Const ActiveColumnIdx As Integer = 0
        Const RowHeaderVisible As Boolean = False
        Const RowIdx As Integer = -1
        Const ColumnIdx As Integer = -1
      End Structure

    End Structure

#Region "EventInfoStruct Structure and EventItemStruct"
    ''' <summary>
    ''' One slot per kind of grid event, grouped by the kind of control that raises it. Each slot is
    ''' an EventItemStruct that SetItems fills.
    ''' </summary>
    Structure EventInfoStruct
      Public EditSpreadCheckBox As EditSpreadCheckBoxStruct
      Public EditSpreadButton As EditSpreadButtonStruct
      Public EditSpreadCombo As EditSpreadComboStruct
      Public EditSpreadColumn As EditSpreadColumnStruct
      Public EditSpreadKeyUp As EditSpreadKeyUpStruct

      ''' <summary>
      ''' A snapshot of a single event: whether it is valid, whether it should raise an event, the
      ''' cell position, the value, and the modifier keys.
      ''' </summary>
      Structure EventItemStruct
        Structure Defaults
          Const Valid As Boolean = False
          Const CauseRaiseEvent As Boolean = False
          Const RowIdx As Integer = -1
          Const ColumnIdx As Integer = -1
          ''' <summary>
          ''' An Object constant can only be Nothing, which is why the value default is declared
          ''' this way.
          ''' </summary>
          Const Value As Object = Nothing
        End Structure

        Public Valid As Boolean
        Public CauseRaiseEvent As Boolean
        Public RowIdx As Integer
        Public ColumnIdx As Integer
        Public CtrlKeyDown As Boolean
        Public ShiftKeyDown As Boolean
        Public Value As Object
        ''' <summary>
        ''' Both branches store the same five arguments. The only difference is the modifier flags,
        ''' which are cleared when the item is invalid and read from the keyboard when it is valid.
        ''' </summary>
        Public Sub SetItems(Optional ByVal tValid As Boolean = Defaults.Valid,
                             Optional ByVal tCauseRaiseEvent As Boolean = Defaults.CauseRaiseEvent,
                             Optional ByVal tRowIdx As Integer = Defaults.RowIdx,
                             Optional ByVal tColumnIdx As Integer = Defaults.ColumnIdx,
                             Optional ByVal tValue As Object = Defaults.Value)
          ' An invalid item always ends with both modifier flags False, so stale key state from an
          ' earlier event never survives a reset.
          If Not tValid Then
            Valid = tValid
            CauseRaiseEvent = tCauseRaiseEvent
            RowIdx = tRowIdx
            ColumnIdx = tColumnIdx
            Value = tValue
            CtrlKeyDown = False
            ShiftKeyDown = False
          Else
            RowIdx = tRowIdx
            ColumnIdx = tColumnIdx
            Value = tValue
            Valid = tValid

            CauseRaiseEvent = tCauseRaiseEvent
            ' The keyboard state is read at the moment SetItems runs, not when the event happened.
            ' SetItems has to be called while the event is being handled for the flags to match
            ' that event.
            CtrlKeyDown = My.Computer.Keyboard.CtrlKeyDown
            ShiftKeyDown = My.Computer.Keyboard.ShiftKeyDown
          End If

        End Sub
      End Structure

      ''' <summary>
      ''' Event groups keyed by control kind. Comboboxes track four separate events, while the other
      ''' kinds track one each.
      ''' </summary>
      Structure EditSpreadButtonStruct
        Dim Click As EventItemStruct
      End Structure
      Structure EditSpreadCheckBoxStruct
        Dim Click As EventItemStruct
      End Structure
      Structure EditSpreadComboStruct
        Dim KeyUp As EventItemStruct
        Dim CloseUp As EventItemStruct
        Dim SelChange As EventItemStruct
        Dim LeaveCell As EventItemStruct
      End Structure
      Structure EditSpreadColumnStruct
        Dim WidthChanged As EventItemStruct
      End Structure
      Structure EditSpreadKeyUpStruct
        Dim Key As EventItemStruct
      End Structure

    End Structure
#End Region

    ''' <summary>
    ''' A row and column range given by start and end indices, with a Valid flag that tells whether
    ''' the range holds meaningful data.
    ''' </summary>
    Structure HoldCopyValueStruct
      Public Value As CopyValueRowColumnStruct
      Structure CopyValueRowColumnStruct
        Dim RowStartIdx As Integer
        Dim RowEndIdx As Integer
        Dim ColumnStartIdx As Integer
        Dim ColumnEndIdx As Integer
        Dim Valid As Boolean
      End Structure

    End Structure

#Region "Enums and Structures"

    Enum Categories
      None = 0
      Heading = 1
      Selection = 2
      Description = 3
    End Enum

    ''' <summary>
    ''' Only Unknown has an explicit value. The rest are numbered in order, so Button = 1, Text = 4
    ''' and None = 18. Inserting a member in the middle renumbers everything after it, which changes
    ''' any integer already stored for those types.
    ''' </summary>
    Enum CellTypes
      Unknown = 0
      Button
      BrowseButton
      DropDown
      Text
      TextRestrictFilename
      ColorPicker
      CheckBox
      Empty
      Remark
      Section
      PreDescription
      Comment
      EditText
      TextRestrictFolderAndFilename
      UnknownSection
      TextPassword
      ProgressBar
      None
    End Enum
    ''' <summary>
    ''' A separate enum from FarPoint's CellHorizontalAlignment, which TextStruct uses. Its members
    ''' are numbered implicitly from Center = 0 to Right = 5.
    ''' </summary>
    Enum CellHorizontalAlignments
      Center
      Distributed
      General
      Justify
      Left
      Right
    End Enum
    ''' <summary>
    ''' Start positions and row sizing constants: 20 for RowMinHeightSize and -1 for
    ''' RowFixedHeightSize.
    ''' </summary>
    Structure Defaults
      Const SpreadStartRow As Integer = 0
      Const SpreadStartCol As Integer = 0
      Const RowMinHeightSize As Integer = 20
      Const RowFixedHeightSize As Integer = -1
    End Structure

#End Region

  End Structure

  ''' <summary>
  ''' The enabled and visible state of each context-menu item, plus a master MenuEnabled flag, kept
  ''' as plain values rather than as the menu items themselves.
  ''' </summary>
  Structure ContextMenuItemsStruct
    Public MenuEnabled As Boolean
    Public InsertRowToolStripMenuItem As ItemStruct
    Public InsertRowsToolStripMenuItem As ItemStruct
    Public InsertRowWSelectionToolStripMenuItem As ItemStruct
    Public InsertRowsWSelectionToolStripMenuItem As ItemStruct
    Public DeleteRowsToolStripMenuItem As ItemStruct
    Public HideColumnsToolStripMenuItem1 As ItemStruct
    Public UnhideColumnsToolStripMenuItem1 As ItemStruct
    Public CopyToolStripMenuItem1 As ItemStruct
    Public CutToolStripMenuItem1 As ItemStruct
    Public PasteToolStripMenuItem1 As ItemStruct
    Public PasteInsertToolStripMenuItem1 As ItemStruct
    Public UndoToolStripMenuItem1 As ItemStruct
    Public RedoToolStripMenuItem1 As ItemStruct

    ''' <summary>
    ''' Resets the state: the menu is disabled, and each of the thirteen items is enabled but
    ''' hidden. An item appears only once its Visible flag is set after this call.
    ''' </summary>
    Public Sub Initialize()
      MenuEnabled = False

      InsertRowToolStripMenuItem.Enabled = True
      InsertRowToolStripMenuItem.Visible = False

      InsertRowsToolStripMenuItem.Enabled = True
      InsertRowsToolStripMenuItem.Visible = False

      InsertRowWSelectionToolStripMenuItem.Enabled = True
      InsertRowWSelectionToolStripMenuItem.Visible = False

      InsertRowsWSelectionToolStripMenuItem.Enabled = True
      InsertRowsWSelectionToolStripMenuItem.Visible = False

      DeleteRowsToolStripMenuItem.Enabled = True
      DeleteRowsToolStripMenuItem.Visible = False

      HideColumnsToolStripMenuItem1.Enabled = True
      HideColumnsToolStripMenuItem1.Visible = False
      UnhideColumnsToolStripMenuItem1.Enabled = True
      UnhideColumnsToolStripMenuItem1.Visible = False

      CopyToolStripMenuItem1.Enabled = True
      CopyToolStripMenuItem1.Visible = False

      CutToolStripMenuItem1.Enabled = True
      CutToolStripMenuItem1.Visible = False

      PasteToolStripMenuItem1.Enabled = True
      PasteToolStripMenuItem1.Visible = False

      PasteInsertToolStripMenuItem1.Enabled = True
      PasteInsertToolStripMenuItem1.Visible = False

      UndoToolStripMenuItem1.Enabled = True
      UndoToolStripMenuItem1.Visible = False

      RedoToolStripMenuItem1.Enabled = True
      RedoToolStripMenuItem1.Visible = False
    End Sub

    ''' <summary>
    ''' The two flags kept for each menu item.
    ''' </summary>
    Structure ItemStruct
      Public Enabled As Boolean
      Public Visible As Boolean
    End Structure

  End Structure

  ''' <summary>
  ''' Parameterless handler signatures for the button, checkbox and key-up notifications.
  ''' </summary>
  Public Delegate Sub EditSpreadButtonClickEventEventHandler()
  Public Delegate Sub EditSpreadCheckBoxClickEventEventHandler()
  Public Delegate Sub EditSpreadKeyUpEventEventHandler()
  Private Delegate Sub dAddRowAutoEditSpread()
  ''' <summary>
  ''' The signature takes a flag, a selection switch and a row count, and returns a Boolean result.
  ''' </summary>
  Private Delegate Function dAddRowEditSpread(ByVal AutoRowValidFlg As Boolean, ByVal UseSelections As Boolean, ByVal NumberOfRows As Integer) As Boolean
  Private Delegate Sub dDeleteRowsEditSpread()
  Private Delegate Sub dSetActiveCell_Invoke(ByVal ActiveRowIdx As Integer, ByVal ActiveColumnIdx As Integer)
  Private Delegate Sub dSetCellBackColor(ByVal Row As Integer, ByVal col As Integer, ByVal bColor As Color)
  Private Delegate Sub dSetupEditSpreadRow_Invoke(ByVal RowIdx As Integer)
  ''' <summary>
  ''' The TextBox is passed ByRef, so a method matching this signature can replace the caller's
  ''' TextBox reference, not just change its contents.
  ''' </summary>
  Private Delegate Function dSetupSpreadSheetInputForm(ByRef tbEditStatus As TextBox, ByVal PerformMouseCursors As Boolean, ByVal FrozenRowCount As Integer, ByVal FrozenColumnCount As Integer) As Boolean
  Private Delegate Sub dShowCell_Invoke(ByVal ViewPortRowCount As Integer, ByVal ViewPortColumnCount As Integer, ByVal ViewPortTopRowPosition As Integer, ByVal ViewPortLeftColumnPosition As Integer, ByVal ActiveRowIdx As Integer, ByVal ActiveColumnIdx As Integer)
  ''' <summary>
  ''' ContextMenuItemsStruct is a structure passed ByVal, so the target receives a copy, and changes
  ''' made to it do not reach the caller.
  ''' </summary>
  Private Delegate Sub dUpdateContextMenuItems_Invoke(ByVal ContextMenuItems As ContextMenuItemsStruct)
  Private Delegate Sub dUpdateEditMode_Invoke()
  Private Delegate Sub dUpdateEditSpreadCell(ByVal RowIdx As Integer, ByVal ColumnIdx As Integer, ByVal Text As String, ByVal Value As String)
  Private Delegate Function dUpdateSpreadSheetInputForm(ByRef tbEditStatus As TextBox, ByVal PerformMouseCursors As Boolean) As Boolean

End Class
''' <summary>
''' Renders the grid's focus indicator as a solid black frame around the given rectangle.
''' </summary>
Public Class ControlsSpreadIndicator
  Implements IFocusIndicatorRenderer

  Public Sub New()
  End Sub

  ''' <summary>
  ''' Each edge is a 2-pixel bar. The right and bottom bars start one pixel inside the far edge, so
  ''' with x = 10 and width = 50 the right bar covers x = 59 and 60, one pixel past the rectangle.
  ''' b1 paints both vertical bars, b3 the top bar and b2 the bottom bar.
  ''' </summary>
  Public Sub Paint(g As Graphics, x As Integer, y As Integer, width As Integer, height As Integer, left As Boolean, top As Boolean, right As Boolean, bottom As Boolean) Implements IFocusIndicatorRenderer.Paint
    Dim b1 As New SolidBrush(Color.Black)
    Dim b2 As New SolidBrush(Color.Black)
    Dim b3 As New SolidBrush(Color.Black)

    g.FillRectangle(b1, x, y, 2, height) 'left vert
    g.FillRectangle(b3, x, y, width, 2) ' top hor
    g.FillRectangle(b1, x + width - 1, y, 2, height) 'right vert
    g.FillRectangle(b2, x, y + height - 1, width, 2) ' bottom hor
    ' The brushes are created on every Paint call, so they are released here to avoid leaking GDI
    ' handles on repeated repaints.
    b1.Dispose()
    b2.Dispose()
    b3.Dispose()
  End Sub

End Class
