' Holds display settings for the input-array controls and the edit grid, and restores spreadsheet
' cell text to its stored values. ControlsStruct.Settings and EditStruct.Settings share one
' pattern: each property is first set to its default, then the caller's Object value is converted
' and stored, so a failed conversion leaves the default in place and adds a readable message to
' the returned list. EditStruct.Settings also resets its Array grid and clears its activation
' state. RevertAllValues then works on that grid's Cells, copying each cell's Orginal text back
' into Current.
Imports FarPoint.Win.Spread

Partial Public Class SpreadSheetInput
  Inherits UserControl

  Partial Public Structure InfoStruct
    Partial Public Structure InputArrayStruct
      Partial Public Structure ControlsStruct

        ''' <summary>
        ''' Every parameter is an Object so that callers can pass raw values such as strings from a
        ''' settings list. An omitted argument takes the matching Defaults constant, and an argument
        ''' passed as Nothing is skipped, so both cases leave the default. The result is empty when
        ''' every supplied value converted. Because this is a structure method, it changes only the
        ''' instance it is called on; calling it on a copy, such as one returned by a property,
        ''' loses the changes.
        ''' </summary>
        Public Function Settings(Optional ByVal iVisible As Object = Defaults.Visible, _
                                 Optional ByVal iWidth As Object = Defaults.Width, _
                                 Optional ByVal iSizeType As Object = Defaults.SizeType, _
                                 Optional ByVal iZoomFactor As Object = Defaults.ZoomFactor, _
                                 Optional ByVal iHorizontalScrollBarPolicy As Object = Defaults.HorizontalScrollBarPolicy, _
                                 Optional ByVal iVerticalScrollBarPolicy As Object = Defaults.VerticalScrollBarPolicy) As List(Of String)

          ' One entry is added for each parameter that fails to convert, so the list holds at most
          ' six messages.
          Dim ErrorDescriptions As New List(Of String)
          ' A new builder is created inside each Catch, so no message carries text from an earlier
          ' failure.
          Dim ErrorDescription As Text.StringBuilder = Nothing
          '
          Me.Visible = Defaults.Visible
          ' IsNothing is true only for Nothing; a value such as 0 or False still goes through the
          ' conversion below.
          If Not IsNothing(iVisible) Then
            ' CBool accepts Booleans, numbers (zero is False, anything else True) and the strings
            ' "True" and "False" in any case; other strings such as "yes" throw and land in the
            ' Catch.
            Try : Me.Visible = CBool(iVisible)
            Catch ex As Exception
              ErrorDescription = New Text.StringBuilder
              ' Only the first message in the list gets the ErrorListRowDescription prefix, and
              ' only when that text is not empty, so the row context appears once at the head of
              ' the list rather than on every entry.
              If ErrorDescriptions.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then ErrorDescription.Append(ErrorListRowDescription)
              ErrorDescription.Append("iVisible") : ErrorDescription.Append(": Expected: ") : ErrorDescription.Append("Boolean")
              ErrorDescription.Append("; ObjectValue: ") : ErrorDescription.Append(iVisible.ToString)
              ErrorDescription.Append(";Defaulted: ") : ErrorDescription.Append(Defaults.Visible.ToString)
              ErrorDescriptions.Add(ErrorDescription.ToString)
            End Try
          End If
          '
          Me.Width = Defaults.Width
          If Not IsNothing(iWidth) Then
            ' CInt rounds half to even and throws on text that is not a number or on values beyond
            ' Integer range. For example, "12.5" stores 12, while "abc" adds "iWidth: Expected:
            ' Integer; ObjectValue: abc;Defaulted: 0" and keeps Width at 0.
            Try : Me.Width = CInt(iWidth)
            Catch ex As Exception
              ErrorDescription = New Text.StringBuilder
              If ErrorDescriptions.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then ErrorDescription.Append(ErrorListRowDescription)
              ErrorDescription.Append("iWidth") : ErrorDescription.Append(": Expected: ") : ErrorDescription.Append("Integer")
              ErrorDescription.Append("; ObjectValue: ") : ErrorDescription.Append(iWidth.ToString)
              ErrorDescription.Append(";Defaulted: ") : ErrorDescription.Append(Defaults.Width.ToString)
              ErrorDescriptions.Add(ErrorDescription.ToString)
            End Try
          End If
          '
          Me.SizeType = Defaults.SizeType
          If Not IsNothing(iSizeType) Then
            ' The value goes through CInt first, so numeric text such as "1" converts. The enum
            ' cast then stores the integer as it is, without checking it against the named members
            ' of SizeType.
            Try : Me.SizeType = CType(CInt(iSizeType), SizeType)
            Catch ex As Exception
              ErrorDescription = New Text.StringBuilder
              If ErrorDescriptions.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then ErrorDescription.Append(ErrorListRowDescription)
              ErrorDescription.Append("iSizeType") : ErrorDescription.Append(": Expected: ") : ErrorDescription.Append("SizeType")
              ErrorDescription.Append("; ObjectValue: ") : ErrorDescription.Append(iSizeType.ToString)
              ErrorDescription.Append(";Defaulted: ") : ErrorDescription.Append(Defaults.SizeType.ToString)
              ErrorDescriptions.Add(ErrorDescription.ToString)
            End Try
          End If
          '
          Me.ZoomFactor = Defaults.ZoomFactor
          If Not IsNothing(iZoomFactor) Then
            ' CSng parses text using the current culture's number format, so "1.5" and "1,5" may
            ' convert differently depending on the machine's settings.
            Try : Me.ZoomFactor = CSng(iZoomFactor)
            Catch ex As Exception
              ErrorDescription = New Text.StringBuilder
              If ErrorDescriptions.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then ErrorDescription.Append(ErrorListRowDescription)
              ErrorDescription.Append("iZoomFactor") : ErrorDescription.Append(": Expected: ") : ErrorDescription.Append("Single")
              ErrorDescription.Append("; ObjectValue: ") : ErrorDescription.Append(iZoomFactor.ToString)
              ErrorDescription.Append(";Defaulted: ") : ErrorDescription.Append(Defaults.ZoomFactor.ToString)
              ErrorDescriptions.Add(ErrorDescription.ToString)
            End Try
          End If
          '
          Me.HorizontalScrollBarPolicy = Defaults.HorizontalScrollBarPolicy
          If Not IsNothing(iHorizontalScrollBarPolicy) Then
            ' As with SizeType, only CInt can throw here; the integer is cast straight to the
            ' FarPoint ScrollBarPolicy enumeration.
            Try : Me.HorizontalScrollBarPolicy = CType(CInt(iHorizontalScrollBarPolicy), ScrollBarPolicy)
            Catch ex As Exception
              ErrorDescription = New Text.StringBuilder
              If ErrorDescriptions.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then ErrorDescription.Append(ErrorListRowDescription)
              ErrorDescription.Append("iHorizontalScrollBarPolicy") : ErrorDescription.Append(": Expected: ") : ErrorDescription.Append("FarPoint.Win.Spread.ScrollBarPolicy")
              ErrorDescription.Append("; ObjectValue: ") : ErrorDescription.Append(iHorizontalScrollBarPolicy.ToString)
              ErrorDescription.Append(";Defaulted: ") : ErrorDescription.Append(Defaults.HorizontalScrollBarPolicy.ToString)
              ErrorDescriptions.Add(ErrorDescription.ToString)
            End Try
          End If
          '
          Me.VerticalScrollBarPolicy = Defaults.VerticalScrollBarPolicy
          If Not IsNothing(iVerticalScrollBarPolicy) Then
            Try : Me.VerticalScrollBarPolicy = CType(CInt(iVerticalScrollBarPolicy), ScrollBarPolicy)
            Catch ex As Exception
              ErrorDescription = New Text.StringBuilder
              If ErrorDescriptions.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then ErrorDescription.Append(ErrorListRowDescription)
              ErrorDescription.Append("iVerticalScrollBarPolicy") : ErrorDescription.Append(": Expected: ") : ErrorDescription.Append("FarPoint.Win.Spread.ScrollBarPolicy")
              ErrorDescription.Append("; ObjectValue: ") : ErrorDescription.Append(iVerticalScrollBarPolicy.ToString)
              ErrorDescription.Append(";Defaulted: ") : ErrorDescription.Append(Defaults.VerticalScrollBarPolicy.ToString)
              ErrorDescriptions.Add(ErrorDescription.ToString)
            End Try
          End If
          '
          Me.ActivatedRow = -1
          ' Both indices are set back to -1, which lies outside any zero-based index, every time
          ' Settings runs, whatever arguments were passed.
          Me.ActivatedColumn = -1
          '
          Return ErrorDescriptions
          '
        End Function

        ''' <summary>
        ''' Supplies both the optional-parameter defaults and the fallback values stored when a
        ''' conversion fails. These controls default to hidden with both scroll bars never shown.
        ''' </summary>
        Public Structure Defaults
          Public Const Visible As Boolean = False
          ''' <summary>
          ''' Assigning Nothing to an Integer constant gives 0, so the default width is 0 and error
          ''' messages report "Defaulted: 0".
          ''' </summary>
          Public Const Width As Integer = Nothing
          Public Const SizeType As SizeType = System.Windows.Forms.SizeType.Absolute
          Public Const ZoomFactor As Single = 1.0#
          Public Const HorizontalScrollBarPolicy As ScrollBarPolicy = ScrollBarPolicy.Never
          Public Const VerticalScrollBarPolicy As ScrollBarPolicy = ScrollBarPolicy.Never
        End Structure

      End Structure

      ''' <summary>
      ''' Holds the edit grid: its activation flags and indices, the same six display settings as
      ''' the controls, the grid data in Array, and heading, selection and description layouts for
      ''' each of the three edit modes.
      ''' </summary>
      Public Structure EditStruct

        Public Activated As Boolean
        Public ActivatedRowIdx As Integer
        Public ActivatedColumnIdx As Integer
        Public EditTextLineFound As Boolean
        Public EditTextWithEqualFound As Boolean
        Public EditWithMultipleSelectionsFound As Boolean
        Public AutoRowEnabled As Boolean
        Public EditTextWithEqualItemsAddedCnt As Integer

        ''' <summary>
        ''' These six fields are overwritten on every call to Settings, first with Defaults and then
        ''' with any value that converts.
        ''' </summary>
        Public Visible As Boolean
        Public Width As Integer
        Public SizeType As SizeType
        Public ZoomFactor As Single
        Public HorizontalScrollBarPolicy As ScrollBarPolicy
        Public VerticalScrollBarPolicy As ScrollBarPolicy

        ''' <summary>
        ''' Array is a structure field, so Settings and RevertAllValues change it in place through
        ''' Me.Array rather than working on a copy.
        ''' </summary>
        Public Array As SpreadSheetStruct

        ''' <summary>
        ''' Each of the three edit modes uses the same shape of heading, selection and description
        ''' settings, held in separate structure types.
        ''' </summary>
        Public EditText As EditTextStruct
        Public EditTextWithEqual As EditTextWithEqualStruct
        Public EditWithMultipleSelections As EditWithMultipleSelectionsStruct

        ''' <summary>
        ''' Works like ControlsStruct.Settings, with two differences: its scroll-bar defaults come
        ''' from this structure's own Defaults, and after the six settings it also resets Array and
        ''' clears the activation fields.
        ''' </summary>
        Public Function Settings(Optional ByVal iVisible As Object = Defaults.Visible, _
                                 Optional ByVal iWidth As Object = Defaults.Width, _
                                 Optional ByVal iSizeType As Object = Defaults.SizeType, _
                                 Optional ByVal iZoomFactor As Object = Defaults.ZoomFactor, _
                                 Optional ByVal iHorizontalScrollBarPolicy As Object = Defaults.HorizontalScrollBarPolicy, _
                                 Optional ByVal iVerticalScrollBarPolicy As Object = Defaults.VerticalScrollBarPolicy) As List(Of String)

          Dim ErrorDescriptions As New List(Of String)
          Dim ErrorDescription As Text.StringBuilder = Nothing
          '
          Me.Visible = Defaults.Visible
          If Not IsNothing(iVisible) Then
            Try : Me.Visible = CBool(iVisible)
            Catch ex As Exception
              ErrorDescription = New Text.StringBuilder
              ' Like the controls version, only the first recorded message carries the row prefix.
              If ErrorDescriptions.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then ErrorDescription.Append(ErrorListRowDescription)
              ErrorDescription.Append("iVisible") : ErrorDescription.Append(": Expected: ") : ErrorDescription.Append("Boolean")
              ErrorDescription.Append("; ObjectValue: ") : ErrorDescription.Append(iVisible.ToString)
              ErrorDescription.Append(";Defaulted: ") : ErrorDescription.Append(Defaults.Visible.ToString)
              ErrorDescriptions.Add(ErrorDescription.ToString)
            End Try
          End If
          '
          Me.Width = Defaults.Width
          If Not IsNothing(iWidth) Then
            Try : Me.Width = CInt(iWidth)
            Catch ex As Exception
              ErrorDescription = New Text.StringBuilder
              If ErrorDescriptions.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then ErrorDescription.Append(ErrorListRowDescription)
              ErrorDescription.Append("iWidth") : ErrorDescription.Append(": Expected: ") : ErrorDescription.Append("Integer")
              ErrorDescription.Append("; ObjectValue: ") : ErrorDescription.Append(iWidth.ToString)
              ErrorDescription.Append(";Defaulted: ") : ErrorDescription.Append(Defaults.Width.ToString)
              ErrorDescriptions.Add(ErrorDescription.ToString)
            End Try
          End If
          '
          Me.SizeType = Defaults.SizeType
          If Not IsNothing(iSizeType) Then
            Try : Me.SizeType = CType(CInt(iSizeType), SizeType)
            Catch ex As Exception
              ErrorDescription = New Text.StringBuilder
              If ErrorDescriptions.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then ErrorDescription.Append(ErrorListRowDescription)
              ErrorDescription.Append("iSizeType") : ErrorDescription.Append(": Expected: ") : ErrorDescription.Append("SizeType")
              ErrorDescription.Append("; ObjectValue: ") : ErrorDescription.Append(iSizeType.ToString)
              ErrorDescription.Append(";Defaulted: ") : ErrorDescription.Append(Defaults.SizeType.ToString)
              ErrorDescriptions.Add(ErrorDescription.ToString)
            End Try
          End If
          '
          Me.ZoomFactor = Defaults.ZoomFactor
          If Not IsNothing(iZoomFactor) Then
            Try : Me.ZoomFactor = CSng(iZoomFactor)
            Catch ex As Exception
              ErrorDescription = New Text.StringBuilder
              If ErrorDescriptions.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then ErrorDescription.Append(ErrorListRowDescription)
              ErrorDescription.Append("iZoomFactor") : ErrorDescription.Append(": Expected: ") : ErrorDescription.Append("Single")
              ErrorDescription.Append("; ObjectValue: ") : ErrorDescription.Append(iZoomFactor.ToString)
              ErrorDescription.Append(";Defaulted: ") : ErrorDescription.Append(Defaults.ZoomFactor.ToString)
              ErrorDescriptions.Add(ErrorDescription.ToString)
            End Try
          End If
          '
          Me.HorizontalScrollBarPolicy = Defaults.HorizontalScrollBarPolicy
          If Not IsNothing(iHorizontalScrollBarPolicy) Then
            Try : Me.HorizontalScrollBarPolicy = CType(CInt(iHorizontalScrollBarPolicy), ScrollBarPolicy)
            Catch ex As Exception
              ErrorDescription = New Text.StringBuilder
              If ErrorDescriptions.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then ErrorDescription.Append(ErrorListRowDescription)
              ErrorDescription.Append("iHorizontalScrollBarPolicy") : ErrorDescription.Append(": Expected: ") : ErrorDescription.Append("FarPoint.Win.Spread.ScrollBarPolicy")
              ErrorDescription.Append("; ObjectValue: ") : ErrorDescription.Append(iHorizontalScrollBarPolicy.ToString)
              ErrorDescription.Append(";Defaulted: ") : ErrorDescription.Append(Defaults.HorizontalScrollBarPolicy.ToString)
              ErrorDescriptions.Add(ErrorDescription.ToString)
            End Try
          End If
          '
          Me.VerticalScrollBarPolicy = Defaults.VerticalScrollBarPolicy
          If Not IsNothing(iVerticalScrollBarPolicy) Then
            Try : Me.VerticalScrollBarPolicy = CType(CInt(iVerticalScrollBarPolicy), ScrollBarPolicy)
            Catch ex As Exception
              ErrorDescription = New Text.StringBuilder
              If ErrorDescriptions.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then ErrorDescription.Append(ErrorListRowDescription)
              ErrorDescription.Append("iVerticalScrollBarPolicy") : ErrorDescription.Append(": Expected: ") : ErrorDescription.Append("FarPoint.Win.Spread.ScrollBarPolicy")
              ErrorDescription.Append("; ObjectValue: ") : ErrorDescription.Append(iVerticalScrollBarPolicy.ToString)
              ErrorDescription.Append(";Defaulted: ") : ErrorDescription.Append(Defaults.VerticalScrollBarPolicy.ToString)
              ErrorDescriptions.Add(ErrorDescription.ToString)
            End Try
          End If
          '
          Me.Array.Settings(True, 0, 0, 0, 0, False, Nothing)
          ' Array has just been reset with fixed arguments; activation is then cleared, with both
          ' indices at -1, so no cell counts as active after Settings returns.
          Me.Activated = False
          Me.ActivatedRowIdx = -1
          Me.ActivatedColumnIdx = -1
          '
          Return ErrorDescriptions
          '
        End Function

        ''' <summary>
        ''' Copies each cell's Orginal text value into Current, undoing edits across the whole grid.
        ''' Cells is indexed as (row, column), so a 3 by 2 grid makes six assignments.
        ''' </summary>
        Public Sub RevertAllValues()
          ' Exits when Cells has never been allocated. An allocated but empty array needs no
          ' check, because both loops then run zero times.
          If IsNothing(Me.Array.Cells) Then Exit Sub

          ' GetLength(0) gives the row count and GetLength(1) the column count; both are measured
          ' from the array itself rather than from RowCount and ColumnCount.
          For rowidx As Integer = 0 To Me.Array.Cells.GetLength(0) - 1
            For columnidx As Integer = 0 To Me.Array.Cells.GetLength(1) - 1
              ' Assigning through the array element changes the stored cell itself, since array
              ' elements are variables rather than copies of the structure.
              Me.Array.Cells(rowidx, columnidx).Text.Value.Current =
                                   Me.Array.Cells(rowidx, columnidx).Text.Value.Orginal
            Next
          Next

        End Sub

        ''' <summary>
        ''' These are the edit grid's defaults. They match the controls' defaults except for
        ''' scrolling: the horizontal bar shows only when needed and the vertical bar always shows.
        ''' </summary>
        Public Structure Defaults
          Public Const Visible As Boolean = False
          Public Const Width As Integer = Nothing
          Public Const SizeType As SizeType = System.Windows.Forms.SizeType.Absolute
          Public Const ZoomFactor As Single = 1.0#
          Public Const HorizontalScrollBarPolicy As ScrollBarPolicy = ScrollBarPolicy.AsNeeded
          Public Const VerticalScrollBarPolicy As ScrollBarPolicy = ScrollBarPolicy.Always
        End Structure

        ''' <summary>
        ''' Groups the font, column and cell settings used for the description area of one edit
        ''' mode.
        ''' </summary>
        Public Structure DescriptionSettingsStruct
          Public Font As FontSettingsStruct
          Public Column As SpreadSheetStruct.ColumnStruct
          Public Cell As SpreadSheetStruct.CellStruct
        End Structure

        ''' <summary>
        ''' EditTextStruct, EditTextWithEqualStruct, EditWithMultipleSelectionsStruct and
        ''' EmptyTextStruct share identical members, so a change to one layout is usually needed in
        ''' all four.
        ''' </summary>
        Public Structure EditTextStruct
          Public Heading As HeadingSettingsStruct
          Public Selection As SelectionSettingsStruct
          Public Description As DescriptionSettingsStruct
        End Structure

        Public Structure EditTextWithEqualStruct
          Public Heading As HeadingSettingsStruct
          Public Selection As SelectionSettingsStruct
          Public Description As DescriptionSettingsStruct
        End Structure

        Public Structure EditWithMultipleSelectionsStruct
          Public Heading As HeadingSettingsStruct
          Public Selection As SelectionSettingsStruct
          Public Description As DescriptionSettingsStruct
        End Structure

        Public Structure EmptyTextStruct
          Public Heading As HeadingSettingsStruct
          Public Selection As SelectionSettingsStruct
          Public Description As DescriptionSettingsStruct
        End Structure

        ''' <summary>
        ''' Holds a font description as plain values: name, size and three style flags.
        ''' </summary>
        Public Structure FontSettingsStruct
          Public Name As String
          Public Size As Single
          Public isBold As Boolean
          Public isItalic As Boolean
          Public isStrikeout As Boolean
        End Structure

        Public Structure HeadingSettingsStruct
          Public Column As SpreadSheetStruct.ColumnStruct
          Public Cell As SpreadSheetStruct.CellStruct
        End Structure

        ''' <summary>
        ''' Both members are arrays, so they stay Nothing until a caller allocates them, and code
        ''' reading them must allow for that.
        ''' </summary>
        Public Structure SelectionSettingsStruct
          Public Column() As SpreadSheetStruct.ColumnStruct
          Public Cell() As SpreadSheetStruct.CellStruct
        End Structure

      End Structure

    End Structure

    Partial Public Structure SpreadSheetStruct
      ''' <summary>
      ''' Describes one grid. RowCount and ColumnCount are stored separately from the arrays below,
      ''' so keeping them in step is up to the code that fills the arrays.
      ''' </summary>
      Public RowCount As Integer
      Public ColumnCount As Integer
      Public ActiveRowIdx As Integer
      Public ActiveColumnIdx As Integer
      Public isModifiedByTEC As Boolean
      Public isModifiedByUser As Boolean
      Public isNOTallowedtoRevert As Boolean
      Public RowHeader As RowHeaderStruct
      Public ColumnHeader As ColumnHeaderStruct

      Public Rows() As RowStruct
      Public Columns() As ColumnStruct
      ''' <summary>
      ''' The first dimension is the row and the second the column, as RevertAllValues reads them.
      ''' </summary>
      Public Cells(,) As CellStruct

    End Structure
  End Structure

End Class
