' Configures cell, browse and operation settings held in nested value types of the
' SpreadSheetInput control, each through a Settings function that takes loosely typed Object
' arguments. Each Settings call first writes a default into every field it handles and then tries
' a conversion. A bad argument therefore leaves the default in place and adds a line to the
' returned list instead of throwing. Error lines follow the pattern VariableName: Expected: type;
' ObjectValue: value;Defaulted: value, and ErrorListRowDescription is prepended only to the first
' line of a list. CellStruct.Settings also marks the cell initialized and clears both modification
' flags, which IsModified reads and ResetIsModified clears again.
Imports FarPoint.Win.Spread
Imports System.Text
Partial Public Class SpreadSheetInput
    Inherits UserControl

    Partial Public Structure InfoStruct
        Partial Public Structure SpreadSheetStruct
            Partial Public Structure CellStruct


                ''' <summary>
                ''' Returns & Populates a List(Of String) of errors.  Error text is in format "VariableName: Expected: ##; ObjectValue: ##;Defaulted: ##"
                ''' </summary>
                Public Function Settings(Optional ByVal iCategory As Object = Categories.None,
                                         Optional ByVal iType As Object = CellTypes.Text,
                                         Optional ByVal iBackColor As String = "White",
                                         Optional ByVal iForeColor As String = "Black",
                                         Optional ByVal iRowSpan As Object = 1,
                                         Optional ByVal iColumnSpan As Object = 1,
                                         Optional ByVal iNote As String = "",
                                         Optional ByVal iLocked As Object = False,
                                         Optional ByVal iHasError As Object = False,
                                         Optional ByVal iErrorMsg As String = "",
                                         Optional ByVal iErrorBackColor As String = "Red",
                                         Optional ByVal iReadOnly As Object = False,
                                         Optional ByVal iRaisesEvent As Object = False,
                                         Optional ByVal iErrorOKControlButtonLockout As Object = False) As List(Of String)

                    ' A new list is built on each call, so entries from earlier calls never carry
                    ' over. An empty result means every Object argument converted, though rejected
                    ' colors are not reported here at all.
                    Dim ErrorList As New List(Of String)
                    ' A fresh builder is created inside each Catch and dropped once its text is
                    ' added to ErrorList; it stays Nothing when every conversion succeeds.
                    Dim ErrorString As StringBuilder = Nothing

                    ' The default is written before the conversion attempt, so a Nothing argument
                    ' or a failed CType leaves None rather than whatever the field held before.
                    ' For example, Settings(iCategory:=Nothing) stores None and adds no error
                    ' line.
                    Category = Categories.None
                    If Not IsNothing(iCategory) Then
                        Try
                            ' A boxed number converts without any check that it names a defined
                            ' member, so an out-of-range number is stored as is. A value that
                            ' cannot be converted at all, such as non-numeric text, ends up in the
                            ' Catch.
                            Category = CType(iCategory, Categories)
                        Catch ex As Exception
                            ErrorString = New StringBuilder
                            ' The row description goes only on the first entry of the list. With
                            ' three bad arguments in one call, only the first line carries it and
                            ' the other two start with the parameter name.
                            If ErrorList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                                ErrorString.Append(ErrorListRowDescription)
                            End If
                            ErrorString.Append("iCategory")
                            ErrorString.Append(": Expected: ")
                            ErrorString.Append("SpreadSheetInput.InfoStruct.Categories")
                            ErrorString.Append("; ObjectValue: ")
                            ' The IsNothing test above is what lets ToString run here without a
                            ' null reference.
                            ErrorString.Append(iCategory.ToString)
                            ' There is no space after this semicolon, unlike "; ObjectValue",
                            ' which matters to any code that splits these lines back into parts.
                            ErrorString.Append(";Defaulted: ")
                            ErrorString.Append(Categories.None.ToString)
                            ErrorList.Add(ErrorString.ToString)
                        End Try
                    End If

                    ' Same default-then-convert pattern as Category, with Text as the fallback
                    ' written into the error line.
                    Type = CellTypes.Text
                    If Not IsNothing(iType) Then
                        Try
                            Type = CType(iType, CellTypes)
                        Catch ex As Exception
                            ErrorString = New StringBuilder
                            If ErrorList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                                ErrorString.Append(ErrorListRowDescription)
                            End If
                            ErrorString.Append("iType")
                            ErrorString.Append(": Expected: ")
                            ErrorString.Append("SpreadSheetInput.InfoStruct.CellTypes")
                            ErrorString.Append("; ObjectValue: ")
                            ErrorString.Append(iType.ToString)
                            ErrorString.Append(";Defaulted: ")
                            ErrorString.Append(CellTypes.Text.ToString)
                            ErrorList.Add(ErrorString.ToString)
                        End Try
                    End If

                    ' cn receives the name that the color check supplies, and that name, not the
                    ' raw argument, is what gets stored in the color fields. cn and cl are shared
                    ' by all three color checks below.
                    Dim cn As String = ""

                    Dim cl As Color

                    ' Unlike the converted fields, a color that CheckColorByArgbOrKnownName
                    ' rejects adds nothing to ErrorList. The field simply keeps "White", so a typo
                    ' in a color name passes silently.
                    BackColor = "White"
                    If Not IsNothing(iBackColor) Then
                        If TesterCommonFunctions.CheckColorByArgbOrKnownName(iBackColor, cl, cn) Then
                            BackColor = cn
                        End If
                    End If

                    ' Same silent fallback as BackColor, here to "Black".
                    ForeColor = "Black"
                    If Not IsNothing(iForeColor) Then
                        If TesterCommonFunctions.CheckColorByArgbOrKnownName(iForeColor, cl, cn) Then
                            ForeColor = cn
                        End If
                    End If
                    ' CInt accepts numeric text and rounds fractions to the nearest even integer:
                    ' "3" becomes 3, and 2.5 becomes 2. There is no range check, so 0 or a
                    ' negative span is stored without an error line.
                    RowSpan = 1
                    If Not IsNothing(iRowSpan) Then
                        Try
                            RowSpan = CInt(iRowSpan)
                        Catch ex As Exception
                            ErrorString = New StringBuilder
                            If ErrorList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                                ErrorString.Append(ErrorListRowDescription)
                            End If
                            ErrorString.Append("iRowSpan")
                            ErrorString.Append(": Expected: ")
                            ErrorString.Append("Integer")
                            ErrorString.Append("; ObjectValue: ")
                            ErrorString.Append(iRowSpan.ToString)
                            ErrorString.Append(";Defaulted: ")
                            ErrorString.Append(1.ToString)
                            ErrorList.Add(ErrorString.ToString)
                        End Try
                    End If
                    ' Converted and defaulted exactly like RowSpan, including the rounding and the
                    ' lack of a range check.
                    ColumnSpan = 1
                    If Not IsNothing(iColumnSpan) Then
                        Try
                            ColumnSpan = CInt(iColumnSpan)
                        Catch ex As Exception
                            ErrorString = New StringBuilder
                            If ErrorList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                                ErrorString.Append(ErrorListRowDescription)
                            End If
                            ErrorString.Append("iColumnSpan")
                            ErrorString.Append(": Expected: ")
                            ErrorString.Append("Integer")
                            ErrorString.Append("; ObjectValue: ")
                            ErrorString.Append(iColumnSpan.ToString)
                            ErrorString.Append(";Defaulted: ")
                            ErrorString.Append(1.ToString)
                            ErrorList.Add(ErrorString.ToString)
                        End Try
                    End If

                    ' Strings have no error path. An explicit Nothing yields "", and any other
                    ' text is stored trimmed, so "  " becomes "".
                    Note = ""
                    If Not IsNothing(iNote) Then
                        Note = iNote.Trim
                    End If


                    ' CBool turns any nonzero number into True and accepts "True", "False" or
                    ' numeric text. Other text such as "yes" throws and lands in the Catch,
                    ' leaving False.
                    Locked = False
                    If Not IsNothing(iLocked) Then
                        Try
                            Locked = CBool(iLocked)
                        Catch ex As Exception
                            ErrorString = New StringBuilder
                            If ErrorList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                                ErrorString.Append(ErrorListRowDescription)
                            End If
                            ErrorString.Append("iLocked")
                            ErrorString.Append(": Expected: ")
                            ErrorString.Append("Boolean")
                            ErrorString.Append("; ObjectValue: ")
                            ErrorString.Append(iLocked.ToString)
                            ErrorString.Append(";Defaulted: ")
                            ErrorString.Append(False.ToString)
                            ErrorList.Add(ErrorString.ToString)
                        End Try
                    End If

                    ' _ReadOnly is handled before HasError although its parameter comes later.
                    ' Error lines follow this processing order, not the order of the parameters.
                    _ReadOnly = False
                    If Not IsNothing(iReadOnly) Then
                        Try
                            _ReadOnly = CBool(iReadOnly)
                        Catch ex As Exception
                            ErrorString = New StringBuilder
                            If ErrorList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                                ErrorString.Append(ErrorListRowDescription)
                            End If
                            ErrorString.Append("iReadOnly")
                            ErrorString.Append(": Expected: ")
                            ErrorString.Append("Boolean")
                            ErrorString.Append("; ObjectValue: ")
                            ErrorString.Append(iReadOnly.ToString)
                            ErrorString.Append(";Defaulted: ")
                            ErrorString.Append(False.ToString)
                            ErrorList.Add(ErrorString.ToString)
                        End Try
                    End If

                    HasError = False
                    If Not IsNothing(iHasError) Then
                        Try
                            HasError = CBool(iHasError)
                        Catch ex As Exception
                            ErrorString = New StringBuilder
                            If ErrorList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                                ErrorString.Append(ErrorListRowDescription)
                            End If
                            ErrorString.Append("iHasError")
                            ErrorString.Append(": Expected: ")
                            ErrorString.Append("Boolean")
                            ErrorString.Append("; ObjectValue: ")
                            ErrorString.Append(iHasError.ToString)
                            ErrorString.Append(";Defaulted: ")
                            ErrorString.Append(False.ToString)
                            ErrorList.Add(ErrorString.ToString)
                        End Try
                    End If

                    ' Trimmed like Note, so a whitespace-only message is stored as "".
                    ErrorMsg = ""
                    If Not IsNothing(iErrorMsg) Then
                        ErrorMsg = iErrorMsg.Trim
                    End If
                    ' Falls back silently to "Red" on a rejected color, with no error line, like
                    ' the other two color fields.
                    ErrorBackColor = "Red"
                    If Not IsNothing(iErrorBackColor) Then
                        If TesterCommonFunctions.CheckColorByArgbOrKnownName(iErrorBackColor, cl, cn) Then
                            ErrorBackColor = cn
                        End If
                    End If


                    ' Handled before RaisesEvent, so its error line, if any, precedes the
                    ' RaisesEvent line.
                    ErrorOKControlButtonLockout = False
                    If Not IsNothing(iErrorOKControlButtonLockout) Then
                        Try
                            ErrorOKControlButtonLockout = CBool(iErrorOKControlButtonLockout)
                        Catch ex As Exception
                            ErrorString = New StringBuilder
                            If ErrorList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                                ErrorString.Append(ErrorListRowDescription)
                            End If
                            ErrorString.Append("iErrorOKControlButtonLockout")
                            ErrorString.Append(": Expected: ")
                            ErrorString.Append("Boolean")
                            ErrorString.Append("; ObjectValue: ")
                            ErrorString.Append(iErrorOKControlButtonLockout.ToString)
                            ErrorString.Append(";Defaulted: ")
                            ErrorString.Append(False.ToString)
                            ErrorList.Add(ErrorString.ToString)
                        End Try
                    End If

                    RaisesEvent = False
                    If Not IsNothing(iRaisesEvent) Then
                        Try
                            RaisesEvent = CBool(iRaisesEvent)
                        Catch ex As Exception
                            ErrorString = New StringBuilder
                            If ErrorList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                                ErrorString.Append(ErrorListRowDescription)
                            End If
                            ErrorString.Append("iRaisesEvent")
                            ErrorString.Append(": Expected: ")
                            ErrorString.Append("Boolean")
                            ErrorString.Append("; ObjectValue: ")
                            ErrorString.Append(iRaisesEvent.ToString)
                            ErrorString.Append(";Defaulted: ")
                            ErrorString.Append(False.ToString)
                            ErrorList.Add(ErrorString.ToString)
                        End Try
                    End If

                    ' Initialized is set even when ErrorList has entries, because every field
                    ' already holds either a converted value or its default. Clearing both flags
                    ' makes a freshly configured cell report IsModified as False.
                    Initialized = True
                    isModifiedByUser = False
                    isModifiedByTEC = False
                    ' CellStruct is a structure, so these assignments change only the instance
                    ' Settings was called on. Calling it on a copy, such as one returned by a
                    ' property or a list indexer, leaves the stored value unchanged.
                    Return ErrorList
                End Function
                ''' <summary>
                ''' Clears only the two modification flags and leaves every other setting as
                ''' Settings left it.
                ''' </summary>
                Public Sub ResetIsModified()
                    isModifiedByUser = False
                    isModifiedByTEC = False
                End Sub
                ''' <summary>
                ''' Returns True when either flag is set. Both flags are written False only by
                ''' Settings and ResetIsModified here, so a change from either source keeps this
                ''' True until one of those runs.
                ''' </summary>
                Public Function IsModified() As Boolean
                    If isModifiedByUser = True OrElse isModifiedByTEC = True Then
                        Return True
                    Else
                        Return False
                    End If

                End Function

                ''' <summary>
                ''' Holds the options for a browse action. Settings fills every field except
                ''' SelectionCellType, which keeps its previous value, zero for a new structure.
                ''' </summary>
                Public Structure BrowseStruct
                    Public Type As BrowseTypes
                    Public Title As String
                    Public Filename As String
                    Public InitialDirectory As String
                    Public Filter As String
                    Public CheckFileExists As Boolean
                    Public Multiselect As Boolean

                    ''' <summary>
                    ''' Not touched by Settings below, so callers must set it directly.
                    ''' </summary>
                    Public SelectionCellType As CellTypes
                    ''' <summary>
                    ''' Returns & Populates a List(Of String) of errors.  Error text is in format "VariableName: Expected: ##; ObjectValue: ##;Defaulted: ##"
                    ''' </summary>
                    Public Function Settings(Optional ByVal iType As Object = BrowseTypes.File,
                    Optional ByVal iTitle As String = "Select File",
                    Optional ByVal iFilename As String = "",
                    Optional ByVal iInitialDirectory As String = "Application.StartupPath",
                                             Optional ByVal iFilter As String = "",
                                             Optional ByVal iCheckFileExists As Object = True,
                                             Optional ByVal iMultiselect As Object = False) As List(Of String)
                        ' A new list is built per call, with the same row-description rule as
                        ' CellStruct.Settings: only the first entry gets the prefix.
                        Dim ErrorList As New List(Of String)
                        Dim ErrorString As StringBuilder = Nothing

                        ' The error text names just "BrowseTypes", without the enclosing path used
                        ' by CellStruct's messages.
                        Type = BrowseTypes.File
                        If Not IsNothing(iType) Then
                            Try
                                Type = CType(iType, BrowseTypes)
                            Catch ex As Exception
                                ErrorString = New StringBuilder
                                If ErrorList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                                    ErrorString.Append(ErrorListRowDescription)
                                End If
                                ErrorString.Append("iType")
                                ErrorString.Append(": Expected: ")
                                ErrorString.Append("BrowseTypes")
                                ErrorString.Append("; ObjectValue: ")
                                ErrorString.Append(iType.ToString)
                                ErrorString.Append(";Defaulted: ")
                                ErrorString.Append(BrowseTypes.File.ToString)
                                ErrorList.Add(ErrorString.ToString)
                            End Try
                        End If
                        ' Nothing falls back to "Select File", but an empty string is kept as ""
                        ' after trimming.
                        Title = "Select File"
                        If Not IsNothing(iTitle) Then
                            Title = iTitle.Trim
                        End If
                        Filename = ""
                        If Not IsNothing(iFilename) Then
                            Filename = iFilename.Trim
                        End If
                        ' The default is the literal text "Application.StartupPath", a marker that
                        ' the next check swaps for the real startup folder. This argument is not
                        ' trimmed, unlike the other strings here, so " Application.StartupPath"
                        ' with a leading space would not match and would be stored as text.
                        InitialDirectory = "Application.StartupPath"
                        If Not IsNothing(iInitialDirectory) Then
                            InitialDirectory = iInitialDirectory
                        End If
                        ' For example, calling with no argument or with Nothing both reach this
                        ' test holding the marker and end with the value of
                        ' Application.StartupPath. Any other text, including "", is kept
                        ' unchanged.
                        If InitialDirectory = "Application.StartupPath" Then
                            InitialDirectory = Application.StartupPath
                        End If
                        Filter = ""
                        If Not IsNothing(iFilter) Then
                            Filter = iFilter.Trim
                        End If
                        ' CheckFileExists is the only Boolean here that defaults to True, and its
                        ' error line reports True as the defaulted value.
                        CheckFileExists = True
                        If Not IsNothing(iCheckFileExists) Then
                            Try
                                CheckFileExists = CBool(iCheckFileExists)
                            Catch ex As Exception
                                ErrorString = New StringBuilder
                                If ErrorList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                                    ErrorString.Append(ErrorListRowDescription)
                                End If
                                ErrorString.Append("iCheckFileExists")
                                ErrorString.Append(": Expected: ")
                                ErrorString.Append("Boolean")
                                ErrorString.Append("; ObjectValue: ")
                                ErrorString.Append(iCheckFileExists.ToString)
                                ErrorString.Append(";Defaulted: ")
                                ErrorString.Append(True.ToString)
                                ErrorList.Add(ErrorString.ToString)
                            End Try
                        End If
                        ' Uses the same CBool rules as the CellStruct flags, defaulting to False.
                        Multiselect = False
                        If Not IsNothing(iMultiselect) Then
                            Try
                                Multiselect = CBool(iMultiselect)
                            Catch ex As Exception
                                ErrorString = New StringBuilder
                                If ErrorList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                                    ErrorString.Append(ErrorListRowDescription)
                                End If
                                ErrorString.Append("iMultiselect")
                                ErrorString.Append(": Expected: ")
                                ErrorString.Append("Boolean")
                                ErrorString.Append("; ObjectValue: ")
                                ErrorString.Append(iMultiselect.ToString)
                                ErrorString.Append(";Defaulted: ")
                                ErrorString.Append(False.ToString)
                                ErrorList.Add(ErrorString.ToString)
                            End Try
                        End If
                        ' Nothing else is set after the conversions, so the returned list is the
                        ' only sign that an argument was replaced.
                        Return ErrorList
                    End Function

                    ''' <summary>
                    ''' Members take 0, 1 and 2 in declaration order, so a new BrowseStruct already
                    ''' reads File before Settings runs.
                    ''' </summary>
                    Public Enum BrowseTypes
                        File
                        FilenameOnly
                        Folder
                    End Enum

                    ''' <summary>
                    ''' These constants mirror the optional-parameter defaults of Settings, but the
                    ''' two are not linked and must be kept in step by hand. InitialDirectory here
                    ''' is the unresolved marker text, not a path.
                    ''' </summary>
                    Public Structure Defaults
                        Public Const Type As BrowseTypes = BrowseTypes.File
                        Public Const Title As String = "Select File"
                        Public Const Filename As String = ""
                        Public Const InitialDirectory As String = "Application.StartupPath"
                        Public Const Filter As String = ""
                        Public Const CheckFileExists As Boolean = True
                        Public Const Multiselect As Boolean = False

                    End Structure

                End Structure

                ''' <summary>
                ''' Describes what an operation does when triggered. Settings sets Type, ClosesForm
                ''' and the button array, and always resets Activated.
                ''' </summary>
                Public Structure OperationStruct
                    Public Type As OperationTypes
                    ''' <summary>
                    ''' Activated is not a Settings parameter; every Settings call writes it back to
                    ''' False.
                    ''' </summary>
                    Public Activated As Boolean
                    Public ClosesForm As Boolean
                    ''' <summary>
                    ''' Each element names a button by Name and grid position together with a rule
                    ''' for when it is enabled.
                    ''' </summary>
                    Public EnableDisableControlButtons() As EnableDisableControlButtonsStruct

                    ''' <summary>
                    ''' Returns & Populates a List(Of String) of errors.  Error text is in format "VariableName: Expected: ##; ObjectValue: ##;Defaulted: ##"
                    ''' </summary>
                    Public Function Settings(Optional ByVal iType As Object = OperationTypes.None,
                                             Optional ByVal iClosesForm As Object = False,
                                             Optional ByVal iEnableDisableControlButtons() As EnableDisableControlButtonsStruct = Nothing) As List(Of String)

                        ' A new list is built per call, with the same error-line format and
                        ' first-entry prefix rule as the other Settings functions.
                        Dim ErrorList As New List(Of String)
                        Dim ErrorString As StringBuilder = Nothing

                        ' A failed conversion falls back to None, and the error text names
                        ' "OperationTypes".
                        Type = OperationTypes.None
                        If Not IsNothing(iType) Then
                            Try
                                Type = CType(iType, OperationTypes)
                            Catch ex As Exception
                                ErrorString = New StringBuilder
                                If ErrorList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                                    ErrorString.Append(ErrorListRowDescription)
                                End If
                                ErrorString.Append("iType")
                                ErrorString.Append(": Expected: ")
                                ErrorString.Append("OperationTypes")
                                ErrorString.Append("; ObjectValue: ")
                                ErrorString.Append(iType.ToString)
                                ErrorString.Append(";Defaulted: ")
                                ErrorString.Append(OperationTypes.None.ToString)
                                ErrorList.Add(ErrorString.ToString)
                            End Try
                        End If

                        ' Converted with CBool like the other flags; a failure leaves False and
                        ' adds an error line.
                        ClosesForm = False
                        If Not IsNothing(iClosesForm) Then
                            Try
                                ClosesForm = CBool(iClosesForm)
                            Catch ex As Exception
                                ErrorString = New StringBuilder
                                If ErrorList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                                    ErrorString.Append(ErrorListRowDescription)
                                End If
                                ErrorString.Append("iClosesForm")
                                ErrorString.Append(": Expected: ")
                                ErrorString.Append("Boolean")
                                ErrorString.Append("; ObjectValue: ")
                                ErrorString.Append(iClosesForm.ToString)
                                ErrorString.Append(";Defaulted: ")
                                ErrorString.Append(False.ToString)
                                ErrorList.Add(ErrorString.ToString)
                            End Try
                        End If

                        ' Reset on every call, so reconfiguring an operation also clears any
                        ' earlier activation.
                        Activated = False

                        ' Arrays are reference types, so this stores the caller's array itself,
                        ' not a copy. Later changes to its elements show through this field. The
                        ' Nothing default leaves the field Nothing, so readers must allow for
                        ' that.
                        EnableDisableControlButtons = iEnableDisableControlButtons

                        Return ErrorList

                    End Function
                    ''' <summary>
                    ''' None is 0, so an OperationStruct that was never configured reads as None.
                    ''' </summary>
                    Public Enum OperationTypes
                        None
                        OK
                        Cancel
                        Revert
                        Custom

                    End Enum

                    ''' <summary>
                    ''' There is no constant for EnableDisableControlButtons, whose default in
                    ''' Settings is Nothing.
                    ''' </summary>
                    Public Structure Defaults
                        Public Const Type As OperationTypes = OperationTypes.None
                        Public Const Activated As Boolean = False
                        Public Const ClosesForm As Boolean = False
                    End Structure

                    ''' <summary>
                    ''' Identifies a button by Name and by RowIdx and ColumnIdx, paired with a
                    ''' ButtonTypes rule.
                    ''' </summary>
                    Public Structure EnableDisableControlButtonsStruct
                        Public Name As String
                        Public Type As ButtonTypes
                        Public RowIdx As Integer
                        Public ColumnIdx As Integer
                        ''' <summary>
                        ''' The first two members take 0 and 1 by position, and Enable reuses 0.
                        ''' </summary>
                        Public Enum ButtonTypes
                            EnableWhenOnly1Selected
                            EnableWhen1orMoreSelected
                            ''' <summary>
                            ''' Enable has the same value as EnableWhenOnly1Selected, so the two
                            ''' cannot be told apart at run time. A comparison with either matches
                            ''' both, and ToString on that value may print either name.
                            ''' </summary>
                            Enable = EnableWhenOnly1Selected

                        End Enum
                    End Structure
                End Structure

                Partial Public Structure TextStruct

                End Structure
            End Structure
        End Structure
    End Structure
End Class
