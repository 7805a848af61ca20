' Holds the spreadsheet's data model apart from the on-screen grid: arrays of row, column and cell
' structures, plus row-header and column-header settings. Settings takes loosely typed Object
' arguments and converts them. It then either rebuilds the Rows, Columns and Cells arrays from
' scratch or only grows them, and returns conversion problems as a list of strings instead of
' throwing. SetRow, SetColumn and SetCell write one element at a given index or at the active row
' or column, and report failures the same way. Modification state lives in two flags on the
' spreadsheet and two on each cell; IsModified reads the spreadsheet pair and
' ResetIsModifiedAllCells clears them.
Imports System.ComponentModel
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Text

Partial Public Class SpreadSheetInput
    Inherits UserControl

    ''' <summary>
    ''' Contains everything about the spreadsheet, except for
    ''' the GUI representation. Define here all basic settings for the spreadsheet,
    ''' like rows, columns, cells, attributes, keep in other structures or constants
    ''' the complex settings like row header, column header, special cells...
    ''' </summary>
    Partial Public Structure InfoStruct

        ''' <summary>
        ''' Contains the current settings of the spreadsheet;
        ''' there are sections here like RowHeader that contains
        ''' all information about visibility, labels, alignments and others.
        ''' </summary>
        Partial Public Structure SpreadSheetStruct

            ''' <summary>
            ''' Applies the settings of the spreadsheet; returns the list of conversion errors
            ''' </summary>
            ''' <param name="Initialize">Initialize all</param>
            Public Function Settings(
                                ByVal Initialize As Object,
                                Optional iRowCount As Object = 0, Optional iColumnCount As Object = 0,
                                Optional iActiveRowIdx As Object = 0, Optional iActiveColumnIdx As Object = 0,
                                Optional iRowHeaderVisible As Object = False,
                                Optional ByVal iColumnHeaders() As ColumnHeaderStruct.HeadersStruct = Nothing) As List(Of String)
                ' Every conversion failure below is recorded here instead of thrown. A failed
                ' argument falls back to its default (False or 0) so the rest of the method still
                ' runs with usable values.
                Dim ErrorList As New List(Of String)
                Dim sb As StringBuilder = Nothing
                Dim bInitialize As Boolean = False
                Dim nRowCount As Integer
                Dim nColumnCount As Integer
                Dim nActiveRowIdx As Integer
                Dim nActiveColumnIdx As Integer
                Dim bRowHeaderVisible As Boolean

                ' A Nothing Initialize is itself reported, with "Defaulted: Nothing", and leaves
                ' bInitialize False, so the call then only grows existing arrays. For the other
                ' arguments, Nothing is accepted silently and simply keeps the default.
                If IsNothing(Initialize) = False Then
                    Try
                        bInitialize = CType(Initialize, Boolean)
                    Catch ex As Exception
                        sb = New StringBuilder
                        ' ErrorListRowDescription is prepended only while the list is still empty,
                        ' so only the first message in a returned list carries it; later messages
                        ' start directly with the argument name.
                        If ErrorList.Count = 0 Then
                            If ErrorListRowDescription.Length > 0 Then sb.Append(ErrorListRowDescription)
                        End If
                        sb.Append("Initialize") : sb.Append(": Expected: ") : sb.Append("Boolean") : sb.Append("; ObjectValue: ") : sb.Append(Initialize.ToString) : sb.Append(";Defaulted: ") : sb.Append(False.ToString)
                        ErrorList.Add(sb.ToString)
                    End Try
                Else
                    sb = New StringBuilder
                    If ErrorList.Count = 0 Then
                        If ErrorListRowDescription.Length > 0 Then sb.Append(ErrorListRowDescription)
                    End If
                    sb.Append("Initialize") : sb.Append(": Expected: ") : sb.Append("Boolean") : sb.Append("; ObjectValue: ") : sb.Append("Nothing") : sb.Append(";Defaulted: ") : sb.Append("Nothing")
                    ErrorList.Add(sb.ToString)
                End If

                ' Conversion uses Visual Basic's CType from Object. A numeric string such as "5"
                ' converts, and a fractional value rounds to even (2.5 becomes 2). Text like "abc"
                ' throws and is reported here, with the count defaulted to 0.
                nRowCount = 0
                If IsNothing(iRowCount) = False Then
                    Try
                        nRowCount = CType(iRowCount, Integer)
                    Catch ex As Exception
                        sb = New StringBuilder
                        If ErrorList.Count = 0 Then
                            If ErrorListRowDescription.Length > 0 Then sb.Append(ErrorListRowDescription)
                        End If
                        sb.Append("iRowCount") : sb.Append(": Expected: ") : sb.Append("Integer") : sb.Append("; ObjectValue: ") : sb.Append(iRowCount.ToString) : sb.Append(";Defaulted: ") : sb.Append(0.ToString)
                        ErrorList.Add(sb.ToString)
                    End Try
                End If

                nColumnCount = 0
                If IsNothing(iColumnCount) = False Then
                    Try
                        nColumnCount = CType(iColumnCount, Integer)
                    Catch ex As Exception
                        sb = New StringBuilder
                        If ErrorList.Count = 0 Then
                            If ErrorListRowDescription.Length > 0 Then sb.Append(ErrorListRowDescription)
                        End If
                        sb.Append("iColumnCount") : sb.Append(": Expected: ") : sb.Append("Integer") : sb.Append("; ObjectValue: ") : sb.Append(iColumnCount.ToString) : sb.Append(";Defaulted: ") : sb.Append(0.ToString)
                        ErrorList.Add(sb.ToString)
                    End Try
                End If

                nActiveRowIdx = 0
                If IsNothing(iActiveRowIdx) = False Then
                    Try
                        nActiveRowIdx = CType(iActiveRowIdx, Integer)
                    Catch ex As Exception
                        sb = New StringBuilder
                        If ErrorList.Count = 0 Then
                            If ErrorListRowDescription.Length > 0 Then sb.Append(ErrorListRowDescription)
                        End If
                        sb.Append("iActiveRowIdx") : sb.Append(": Expected: ") : sb.Append("Integer") : sb.Append("; ObjectValue: ") : sb.Append(iActiveRowIdx.ToString) : sb.Append(";Defaulted: ") : sb.Append(0.ToString)
                        ErrorList.Add(sb.ToString)
                    End Try
                End If

                nActiveColumnIdx = 0
                If IsNothing(iActiveColumnIdx) = False Then
                    Try
                        nActiveColumnIdx = CType(iActiveColumnIdx, Integer)
                    Catch ex As Exception
                        sb = New StringBuilder
                        If ErrorList.Count = 0 Then
                            If ErrorListRowDescription.Length > 0 Then sb.Append(ErrorListRowDescription)
                        End If
                        sb.Append("iActiveColumnIdx") : sb.Append(": Expected: ") : sb.Append("Integer") : sb.Append("; ObjectValue: ") : sb.Append(iActiveColumnIdx.ToString) : sb.Append(";Defaulted: ") : sb.Append(0.ToString)
                        ErrorList.Add(sb.ToString)
                    End Try
                End If

                bRowHeaderVisible = False
                If IsNothing(iRowHeaderVisible) = False Then
                    Try
                        bRowHeaderVisible = CType(iRowHeaderVisible, Boolean)
                    Catch ex As Exception
                        sb = New StringBuilder
                        If ErrorList.Count = 0 Then
                            If ErrorListRowDescription.Length > 0 Then sb.Append(ErrorListRowDescription)
                        End If
                        sb.Append("iRowHeaderVisible") : sb.Append(": Expected: ") : sb.Append("Boolean") : sb.Append("; ObjectValue: ") : sb.Append(iRowHeaderVisible.ToString) : sb.Append(";Defaulted: ") : sb.Append(False.ToString)
                        ErrorList.Add(sb.ToString)
                    End Try
                End If

                ' Initializing discards all rows and clears both spreadsheet-level modified flags;
                ' Columns and Cells are erased at their own steps below, so each is rebuilt from
                ' scratch.
                If bInitialize = True Then
                    'Reinicializalo todos
                    Erase Me.Rows
                    Me.isModifiedByUser = False
                    Me.isModifiedByTEC = False
                End If

                ' Outside initialization, Rows only grows: a smaller nRowCount leaves the array as
                ' it is. The check compares against RowCount before that value is raised further
                ' down, so it must stay ahead of that update. After initializing with nRowCount 0,
                ' Rows stays Nothing.
                If nRowCount > 0 Then
                    If bInitialize = True OrElse IsNothing(Me.Rows) = True Then
                        ReDim Me.Rows(0 To nRowCount - 1)
                    Else
                        If Me.RowCount < nRowCount Then
                            ReDim Preserve Me.Rows(0 To nRowCount - 1)
                        End If
                    End If
                End If
                ' Same grow-only rule as for Rows, again compared against ColumnCount before it is
                ' updated.
                If bInitialize = True Then Erase Me.Columns
                If nColumnCount > 0 Then
                    If bInitialize = True OrElse IsNothing(Me.Columns) = True Then
                        ReDim Me.Columns(0 To nColumnCount - 1)
                    Else
                        If Me.ColumnCount < nColumnCount Then
                            ReDim Preserve Me.Columns(0 To nColumnCount - 1)
                        End If
                    End If
                End If

                ' The counts are reset and then raised to at least the requested values, so
                ' outside initialization each ends up as the larger of old and new. For example,
                ' RowCount 3 with nRowCount 5 gives 5, while ColumnCount 4 with nColumnCount 2
                ' keeps 4.
                If bInitialize = True Then
                    Me.RowCount = 0
                    Me.ColumnCount = 0
                End If
                If Me.RowCount < nRowCount Then Me.RowCount = nRowCount
                If Me.ColumnCount < nColumnCount Then Me.ColumnCount = nColumnCount

                If bInitialize = True Then Erase Me.Cells
                ' Cells is resized only when both requested counts are positive. It is sized from
                ' the updated RowCount and ColumnCount, not from the arguments, so with the
                ' example above it becomes 5 by 4.
                If nRowCount > 0 AndAlso nColumnCount > 0 Then
                    If bInitialize = True OrElse IsNothing(Me.Cells) = True Then
                        ReDim Me.Cells(0 To Me.RowCount - 1, 0 To Me.ColumnCount - 1)
                    Else
                        ' ReDim Preserve can change only the last dimension of a two-dimensional
                        ' array, so the grid is resized by hand. After the assignment, oldCells
                        ' refers to the previous grid, and the following ReDim leaves that grid
                        ' untouched while a new one is allocated. The copy relies on the old
                        ' dimensions fitting inside the new RowCount by ColumnCount.
                        Dim oldCells(0 To Me.Cells.GetLength(0) - 1, 0 To Me.Cells.GetLength(1) - 1) As CellStruct
                        oldCells = Me.Cells
                        ReDim Me.Cells(0 To Me.RowCount - 1, 0 To Me.ColumnCount - 1)
                        With Me
                            ' Old cells keep their indices in the top-left corner; cells beyond
                            ' the old bounds hold the structure default, with Initialized False.
                            For i As Integer = 0 To oldCells.GetLength(0) - 1
                                For j As Integer = 0 To oldCells.GetLength(1) - 1
                                    .Cells(i, j) = oldCells(i, j)
                                Next
                            Next
                        End With
                    End If
                End If

                ' The active position and header settings are applied only on initialization. A
                ' non-initializing call ignores iActiveRowIdx, iActiveColumnIdx, iRowHeaderVisible
                ' and iColumnHeaders, though their conversion errors are still reported.
                If bInitialize = True Then
                    Me.ActiveRowIdx = nActiveRowIdx
                    Me.ActiveColumnIdx = nActiveColumnIdx
                    Me.RowHeader.Settings(bRowHeaderVisible)
                    ' Passing Nothing for iColumnHeaders makes the column header invisible, as
                    ' decided in ColumnHeaderStruct.Settings.
                    Me.ColumnHeader.Settings(iColumnHeaders)
                End If

                Return ErrorList
            End Function

            ''' <summary>
            ''' True when either the user flag or the TEC flag is set; the per-cell flags are not
            ''' consulted here.
            ''' </summary>
            Public Function IsModified() As Boolean
                If Me.isModifiedByUser = True OrElse Me.isModifiedByTEC = True then
                    Return True
                End If
                Return false
            End Function
            '''------------------------------------------------------------------------------------------------------
            ''' <summary> Funciones para la conexión con el <see cref="SpreadSheetInput"/></summary> 
            '''------------------------------------------------------------------------------------------------------
            Public Function SetRow(ByVal RowIdx As Object, ByVal Row As SpreadSheetInput.InfoStruct.SpreadSheetStruct.RowStruct) As List(Of String)
                ' Returns an empty list on success; both conversion and assignment failures are
                ' captured, so no exception leaves this method.
                Dim ErrorList As New List(Of String)
                Dim sb As StringBuilder = Nothing
                ' -1 means the active row. It is the fallback when RowIdx is Nothing or cannot be
                ' converted, and an explicit -1 behaves the same way.
                Dim nRowIdx As Integer = -1
                If IsNothing(RowIdx) = False Then
                    Try
                        nRowIdx = CType(RowIdx, Integer)
                    Catch ex As Exception
                        sb = New StringBuilder
                        If ErrorList.Count = 0 Then
                            If ErrorListRowDescription.Length > 0 Then sb.Append(ErrorListRowDescription)
                        End If
                        sb.Append("RowIdx") : sb.Append(": Expected: ") : sb.Append("Integer") : sb.Append("; ObjectValue: ") : sb.Append(RowIdx.ToString) : sb.Append(";Defaulted: ") : sb.Append("-1")
                        ErrorList.Add(sb.ToString)
                    End Try
                End If

                ' An index outside Rows, or Rows still being Nothing, throws here and becomes an
                ' "Error: " message with the exception text. This method never resizes Rows, so
                ' Settings or SetRowCount must have sized it first.
                Try
                    If nRowIdx = -1 Then nRowIdx = Me.ActiveRowIdx
                    Me.Rows(nRowIdx) = Row
                Catch ex As Exception
                    sb = New StringBuilder
                    If ErrorList.Count = 0 Then
                        If ErrorListRowDescription.Length > 0 Then sb.Append(ErrorListRowDescription)
                    End If
                    sb.Append("Error: ")
                    sb.Append(TesterCommonFunctions.ExceptionToString(ex))
                    ErrorList.Add(sb.ToString)
                End Try

                Return ErrorList
            End Function

            ''' <summary>
            ''' Resizes Rows to exactly the given number of entries, shrinking or growing while
            ''' keeping existing ones; 0 leaves an empty array. The parameter shadows the
            ''' spreadsheet's RowCount, and neither that value nor the Cells grid is changed here.
            ''' </summary>
            Public Sub SetRowCount(ByVal RowCount As Integer)
                If IsNothing(Me.Rows) = True Then
                    ReDim Me.Rows(0 To RowCount - 1)
                Else
                    ReDim Preserve Me.Rows(0 To RowCount - 1)
                End If

                ' Only entries not yet initialized get defaults (height 24). Rows kept from before
                ' therefore retain their settings, while newly added entries start with
                ' Initialized False and are filled here.
                For i As Integer = 0 To Me.Rows.Length - 1
                    If Me.Rows(i).Initialized = False Then Me.Rows(i).Settings()
                Next
            End Sub

            ''' <summary>
            ''' Works like SetRow but on Columns. ColumnIdx is already an Integer, so -1 selects the
            ''' active column and an out-of-range index is reported from the assignment below.
            ''' </summary>
            Public Function SetColumn(ByVal ColumnIdx As Integer, ByVal Column As SpreadSheetInput.InfoStruct.SpreadSheetStruct.ColumnStruct) As List(Of String)
                Dim ErrorList As New List(Of String)
                Dim sb As StringBuilder = Nothing
                Dim nColumnIdx As Integer = -1
                If IsNothing(ColumnIdx) = False Then
                    Try
                        nColumnIdx = ColumnIdx
                    Catch ex As Exception
                        sb = New StringBuilder
                        If ErrorList.Count = 0 Then
                            If ErrorListRowDescription.Length > 0 Then sb.Append(ErrorListRowDescription)
                        End If
                        sb.Append("ColumnIdx") : sb.Append(": Expected: ") : sb.Append("Integer") : sb.Append("; ObjectValue: ") : sb.Append(ColumnIdx.ToString) : sb.Append(";Defaulted: ") : sb.Append("-1")
                        ErrorList.Add(sb.ToString)
                    End Try
                End If

                Try
                    If nColumnIdx = -1 Then nColumnIdx = Me.ActiveColumnIdx
                    Me.Columns(nColumnIdx) = Column
                Catch ex As Exception
                    sb = New StringBuilder
                    If ErrorList.Count = 0 Then
                        If ErrorListRowDescription.Length > 0 Then sb.Append(ErrorListRowDescription)
                    End If
                    sb.Append("Error: ")
                    sb.Append(TesterCommonFunctions.ExceptionToString(ex))
                    ErrorList.Add(sb.ToString)
                End Try

                Return ErrorList
            End Function

            ''' <summary>
            ''' Mirrors SetRowCount for Columns: an exact resize that keeps existing entries, then
            ''' the default width of 24 for entries not yet initialized. ColumnCount and Cells are
            ''' left unchanged.
            ''' </summary>
            Public Sub SetColumnCount(ByVal ColumnCount As Integer)
                If IsNothing(Me.Columns) = True Then
                    ReDim Me.Columns(0 To ColumnCount - 1)
                Else
                    ReDim Preserve Me.Columns(0 To ColumnCount - 1)
                End If

                For i As Integer = 0 To Me.Columns.Length - 1
                    If Me.Columns(i).Initialized = False Then Me.Columns(i).Settings()
                Next
            End Sub

            ''' <summary>
            ''' Each index defaults to -1, meaning the active row or column. An omitted Cell stores
            ''' the structure's default value, with every field zero, False or Nothing. For example,
            ''' SetCell(, 2, c) with ActiveRowIdx 3 writes c to Cells(3, 2).
            ''' </summary>
            Public Function SetCell(Optional ByVal RowIdx As Object = -1, Optional ByVal ColumnIdx As Object = -1, Optional ByVal Cell As SpreadSheetInput.InfoStruct.SpreadSheetStruct.CellStruct = Nothing) As List(Of String)
                Dim ErrorList As New List(Of String)
                Dim sb As StringBuilder = Nothing
                Dim nRowIdx As Integer = -1
                If IsNothing(RowIdx) = False Then
                    Try
                        nRowIdx = CType(RowIdx, Integer)
                    Catch ex As Exception
                        sb = New StringBuilder
                        If ErrorList.Count = 0 Then
                            If ErrorListRowDescription.Length > 0 Then sb.Append(ErrorListRowDescription)
                        End If
                        sb.Append("RowIdx") : sb.Append(": Expected: ") : sb.Append("Integer") : sb.Append("; ObjectValue: ") : sb.Append(RowIdx.ToString) : sb.Append(";Defaulted: ") : sb.Append("-1")
                        ErrorList.Add(sb.ToString)
                    End Try
                End If

                Dim nColumnIdx As Integer = -1
                If IsNothing(ColumnIdx) = False Then
                    Try
                        nColumnIdx = CType(ColumnIdx, Integer)
                    Catch ex As Exception
                        sb = New StringBuilder
                        If ErrorList.Count = 0 Then
                            If ErrorListRowDescription.Length > 0 Then sb.Append(ErrorListRowDescription)
                        End If
                        sb.Append("ColumnIdx") : sb.Append(": Expected: ") : sb.Append("Integer") : sb.Append("; ObjectValue: ") : sb.Append(ColumnIdx.ToString) : sb.Append(";Defaulted: ") : sb.Append("-1")
                        ErrorList.Add(sb.ToString)
                    End Try
                End If

                ' An index whose conversion failed arrives here as -1 and is therefore redirected
                ' to the active position instead of aborting the call.
                Try
                    If nRowIdx = -1 Then nRowIdx = Me.ActiveRowIdx
                    If nColumnIdx = -1 Then nColumnIdx = Me.ActiveColumnIdx
                    Me.Cells(nRowIdx, nColumnIdx) = Cell
                Catch ex As Exception
                    sb = New StringBuilder
                    If ErrorList.Count = 0 Then
                        If ErrorListRowDescription.Length > 0 Then sb.Append(ErrorListRowDescription)
                    End If
                    sb.Append("Error: ")
                    sb.Append(TesterCommonFunctions.ExceptionToString(ex))
                    ErrorList.Add(sb.ToString)
                End Try

                Return ErrorList
            End Function

            ''' <summary>
            ''' Walks the RowCount by ColumnCount area of Cells and clears flags only on cells that
            ''' are neither Locked nor _ReadOnly; protected cells keep theirs. The spreadsheet-level
            ''' flags are cleared regardless, so IsModified returns False afterwards even if such a
            ''' cell still carries a flag.
            ''' </summary>
            Public Sub ResetIsModifiedAllCells()
                For i As Integer = 0 To Me.RowCount - 1
                    For j As Integer = 0 To Me.ColumnCount - 1
                        If Me.Cells(i, j).Locked = False AndAlso Me.Cells(i, j)._ReadOnly = False Then
                                Me.Cells(i, j).ResetIsModified()
                        End If
                    Next
                Next
                Me.isModifiedByTEC = False
                Me.isModifiedByUser = False
            End Sub

            Partial Public Structure RowHeaderStruct
                ''' <summary>
                ''' Set by Settings; a default RowHeaderStruct has it False.
                ''' </summary>
                Dim Initialized As Boolean
                Dim Visible As Boolean
                ''' <summary>
                ''' Settings never assigns Headers, so it keeps whatever value it already had.
                ''' </summary>
                Dim Headers() As ColumnHeaderStruct.HeadersStruct

                Public Sub Settings(Optional ByVal iVisible As Boolean = False)
                    Me.Initialized = True
                    Me.Visible = iVisible
                End Sub

                ''' <summary>
                ''' Matches the default of the iVisible parameter of Settings.
                ''' </summary>
                Public Structure Defaults
                    Public Const Visible As Boolean = False
                End Structure
            End Structure

            Public Structure ColumnHeaderStruct
                Dim Initialized As Boolean
                Dim Visible As Boolean
                Dim Headers() As HeadersStruct

                ''' <summary>
                ''' Any non-Nothing array, even an empty one, makes the header visible, and Nothing
                ''' hides it. The array is stored by reference, so later changes the caller makes to
                ''' its elements show up here.
                ''' </summary>
                Public Sub Settings(Optional ByVal iHeaders() As HeadersStruct = Nothing)
                    Me.Initialized = True
                    If IsNothing(iHeaders) = True Then
                        Me.Visible = False
                    Else
                        Me.Visible = True
                    End If
                    Me.Headers = iHeaders
                End Sub

                Public Structure HeadersStruct
                    Dim BackColor As String
                    Dim ForeColor As String
                    Dim Font As System.Drawing.Font
                    Dim VerticalAlignment As CellVerticalAlignment
                    Dim HorizontalAlignment As CellHorizontalAlignment
                    Dim Label As String
                    Dim Visible As Boolean

                    ''' <summary>
                    ''' These defaults match the constants in ColumnHeaderStruct.Defaults; iVisible
                    ''' True corresponds to Defaults.Hide False.
                    ''' </summary>
                    Public Sub Settings(Optional ByVal ifontname As String = "Microsoft Sans Serif",
                                        Optional ByVal ifontsize As Single = 8.25F,
                                        Optional ByVal iisBold As Boolean = False,
                                        Optional ByVal iisItalic As Boolean = False,
                                        Optional ByVal iisStrikeout As Boolean = False,
                                        Optional ByVal iVerticalAlignment As CellVerticalAlignment = CellVerticalAlignment.Center,
                                        Optional ByVal iHorizontalAlignment As CellHorizontalAlignment = CellHorizontalAlignment.Center,
                                        Optional ByVal iBackColor As String = "LightGray",
                                        Optional ByVal iForeColor As String = "Black",
                                        Optional ByVal iLabel As String = "",
                                        Optional ByVal iVisible As Boolean = True)
                        Me.Font = SpreadSheetInput.CreateFont(ifontname, ifontsize, iisBold, iisItalic, iisStrikeout)
                        Me.VerticalAlignment = iVerticalAlignment
                        Me.HorizontalAlignment = iHorizontalAlignment
                        ' Each color is stored as the string left in sColor by
                        ' CheckColorByArgbOrKnownName, not as it was passed in. When the check
                        ' fails, the field keeps its previous value, which is Nothing for a fresh
                        ' structure.
                        Dim sColor As String = ""
                        Dim oColor As Color = Nothing
                        If TesterCommonFunctions.CheckColorByArgbOrKnownName(iBackColor, oColor, sColor) Then
                            Me.BackColor = sColor
                        End If
                        If TesterCommonFunctions.CheckColorByArgbOrKnownName(iForeColor, oColor, sColor) Then
                            Me.ForeColor = sColor
                        End If
                        Me.Label = iLabel
                        Me.Visible = iVisible
                    End Sub
                End Structure

                ''' <summary>
                ''' Repeats the optional parameter values of HeadersStruct.Settings so they can be
                ''' read outside a call.
                ''' </summary>
                Public Structure Defaults
                    Public Const fontname As String = "Microsoft Sans Serif"
                    Public Const fontsize As Single = 8.25F
                    Public Const isBold As Boolean = False
                    Public Const isItalic As Boolean = False
                    Public Const isStrikeout As Boolean = False
                    Public Const VerticalAlignment As CellVerticalAlignment = CellVerticalAlignment.Center
                    Public Const HorizontalAlignment As CellHorizontalAlignment = CellHorizontalAlignment.Center
                    Public Const BackColor As String = "LightGray"
                    Public Const ForeColor As String = "Black"
                    Public Const Label As String = ""
                    Public Const Hide As Boolean = False
                End Structure
            End Structure

            Public Structure RowStruct
                Dim Initialized As Boolean
                Dim Tag As String
                Dim EditorControlScriptRowIdx As Integer
                Dim Height As Integer

                ''' <summary>
                ''' Height starts at 24. A Nothing argument keeps that value without a message,
                ''' while an unconvertible one keeps it and adds a message. Initialized becomes True
                ''' in both cases, so SetRowCount will not reapply defaults to this row.
                ''' </summary>
                Public Function Settings(Optional ByVal iHeight As Object = Defaults.Height) As List(Of String)
                    Dim ErrorList As New List(Of String)
                    Dim sb As StringBuilder = Nothing
                    Me.Height = Defaults.Height
                    If IsNothing(iHeight) = False Then
                        Try
                            Me.Height = CType(iHeight, Integer)
                        Catch ex As Exception
                            sb = New StringBuilder
                            If ErrorList.Count = 0 Then
                                If ErrorListRowDescription.Length > 0 Then sb.Append(ErrorListRowDescription)
                            End If
                            sb.Append("iHeight") : sb.Append(": Expected: ") : sb.Append("Integer") : sb.Append("; ObjectValue: ") : sb.Append(iHeight.ToString) : sb.Append(";Defaulted: ") : sb.Append(Defaults.Height.ToString)
                            ErrorList.Add(sb.ToString)
                        End Try
                    End If
                    Me.Initialized = True
                    Return ErrorList
                End Function

                Public Structure Defaults
                    Public Const Height As Integer = 24
                End Structure
            End Structure

            Public Structure ColumnStruct
                Dim Initialized As Boolean
                Dim Width As Integer

                ''' <summary>
                ''' Same pattern as RowStruct.Settings, with Width defaulting to 24. The row and
                ''' column defaults are separate constants, so changing one does not change the
                ''' other.
                ''' </summary>
                Public Function Settings(Optional ByVal iWidth As Object = Defaults.Width) As List(Of String)
                    Dim ErrorList As New List(Of String)
                    Dim sb As StringBuilder = Nothing
                    Me.Width = Defaults.Width
                    If IsNothing(iWidth) = False Then
                        Try
                            Me.Width = CType(iWidth, Integer)
                        Catch ex As Exception
                            sb = New StringBuilder
                            If ErrorList.Count = 0 Then
                                If ErrorListRowDescription.Length > 0 Then sb.Append(ErrorListRowDescription)
                            End If
                            sb.Append("iWidth") : sb.Append(": Expected: ") : sb.Append("Integer") : sb.Append("; ObjectValue: ") : sb.Append(iWidth.ToString) : sb.Append(";Defaulted: ") : sb.Append(Defaults.Width.ToString)
                            ErrorList.Add(sb.ToString)
                        End Try
                    End If
                    Me.Initialized = True
                    Return ErrorList
                End Function

                Public Structure Defaults
                    Public Const Width As Integer = 24
                End Structure
            End Structure

            Partial Public Structure CellStruct
                Dim Initialized As Boolean
                Dim Category As Categories
                Dim [Type] As CellTypes
                Dim BackColor As String
                Dim ForeColor As String
                Dim Text As TextStruct
                Dim RowSpan As Integer
                Dim ColumnSpan As Integer
                ''' <summary>
                ''' Per-cell modification flags; ResetIsModifiedAllCells clears them through
                ''' ResetIsModified only when Locked and _ReadOnly are both False.
                ''' </summary>
                Dim isModifiedByUser As Boolean
                Dim isModifiedByTEC As Boolean
                Dim Browse As BrowseStruct
                Dim Operation As OperationStruct
                Dim Note As String
                ''' <summary>
                ''' If either Locked or _ReadOnly is True, the cell is skipped by
                ''' ResetIsModifiedAllCells and keeps its modified flags.
                ''' </summary>
                Dim Locked As Boolean
                Dim _ReadOnly As Boolean
                Dim HasError As Boolean
                Dim ErrorMsg As String
                Dim ErrorBackColor As String
                Dim ErrorOKControlButtonLockout As Boolean
                Dim RaisesEvent As Boolean
            End Structure
        End Structure

    End Structure
End Class
