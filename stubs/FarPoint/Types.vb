' Stand-in for FarPoint Spread for Windows Forms, written for SoldaBex: enums, cell types, event
' arguments and the small classes that only carry settings.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Namespace FarPoint.Win

    ''' <summary>
    ''' Most types here only carry values. The drag event arguments have no way to set their
    ''' properties, so any instance reports zeros, whereas FarPoint fills them from the drag that
    ''' raised the event.
    ''' </summary>
    Public Enum VisualStyles
        Auto
        [On]
        Off
    End Enum

    Public Enum ButtonTextAlign
        TextLeftPictureRight
        TextRightPictureLeft
    End Enum

End Namespace

Namespace FarPoint.Win.Spread.Model

    Public Enum ReferenceStyle
        A1
        R1C1
    End Enum

    ' Anchor is the top-left and lead the bottom-right cell of the selection (the active cell when
    ' nothing is selected). Column -1 in IsSelected asks for the whole row.
    Public Interface ISheetSelectionModel
        ReadOnly Property AnchorRow As Integer
        ReadOnly Property AnchorColumn As Integer
        ReadOnly Property LeadRow As Integer
        ReadOnly Property LeadColumn As Integer
        Function IsSelected(row As Integer, column As Integer) As Boolean
    End Interface

End Namespace

Namespace FarPoint.Win.Spread

    Public Enum ScrollBarPolicy
        AsNeeded
        Always
        Never
    End Enum

    Public Enum ScrollBarTrackPolicy
        Off
        Vertical
        Horizontal
        Both
    End Enum

    Public Enum TextTipPolicy
        Off
        Fixed
        Floating
    End Enum

    Public Enum CellHorizontalAlignment
        General
        Left
        Center
        Right
        Justify
        Distributed
    End Enum

    Public Enum CellVerticalAlignment
        General
        Top
        Center
        Bottom
        Justify
        Distributed
    End Enum

    Public Enum ClipboardCopyOptions
        All
    End Enum

    Public Enum ClipboardPasteOptions
        All
    End Enum

    Public Enum VerticalPosition
        Top
        Center
        Bottom
    End Enum

    Public Enum HorizontalPosition
        Left
        Center
        Right
    End Enum

    Public Enum InputMapMode
        WhenFocused
        WhenAncestorOfFocused
    End Enum

    Public Enum GridLineType
        None
        Flat
    End Enum

    ' A cell range; the end is Row + RowCount - 1 and Column + ColumnCount - 1.
    Public Class CellRange
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Public ReadOnly Property RowCount As Integer
        Public ReadOnly Property ColumnCount As Integer

        Public Sub New(row As Integer, column As Integer, rowCount As Integer, columnCount As Integer)
            Me.Row = row : Me.Column = column : Me.RowCount = rowCount : Me.ColumnCount = columnCount
        End Sub
    End Class

    ' A key that the input map holds is not handled by the grid: it goes on to the form.
    Public Class InputMap
        Friend ReadOnly Map As New Dictionary(Of Keys, Object)

        Public Sub Put(keystroke As Keystroke, action As Object)
            Map(keystroke.Key) = action
        End Sub
    End Class

    Public Class Keystroke
        Friend ReadOnly Key As Keys

        Public Sub New(keyCode As Keys, modifiers As Keys)
            Key = keyCode Or modifiers
        End Sub
    End Class

    Public NotInheritable Class SpreadActions
        Public Shared ReadOnly None As New Object
    End Class

    Public Interface IFocusIndicatorRenderer
        Sub Paint(g As Graphics, x As Integer, y As Integer, width As Integer, height As Integer, left As Boolean, top As Boolean, right As Boolean, bottom As Boolean)
    End Interface

    Public Class DefaultFocusIndicatorRenderer
        Implements IFocusIndicatorRenderer

        Public Sub Paint(g As Graphics, x As Integer, y As Integer, width As Integer, height As Integer, left As Boolean, top As Boolean, right As Boolean, bottom As Boolean) Implements IFocusIndicatorRenderer.Paint
            ControlPaint.DrawFocusRectangle(g, New Rectangle(x, y, width, height))
        End Sub
    End Class

    Public Class SolidFocusIndicatorRenderer
        Implements IFocusIndicatorRenderer
        Private ReadOnly Color As Color, Thickness As Integer

        Public Sub New(color As Color, thickness As Integer)
            Me.Color = color : Me.Thickness = thickness
        End Sub

        Public Sub Paint(g As Graphics, x As Integer, y As Integer, width As Integer, height As Integer, left As Boolean, top As Boolean, right As Boolean, bottom As Boolean) Implements IFocusIndicatorRenderer.Paint
            Using p As New Pen(Color, Thickness)
                g.DrawRectangle(p, x, y, width - 1, height - 1)
            End Using
        End Sub
    End Class

    ' Appearance settings: stored, not applied.
    Public Class DefaultScrollBarRenderer
    End Class

    Public Class FpScrollBarButtonCollection
        Friend ReadOnly Buttons As String

        Public Sub New(buttons As String)
            Me.Buttons = buttons
        End Sub
    End Class

    Public Class FpScrollBar
        Public Property Buttons As FpScrollBarButtonCollection
        Public Property Name As String
        Public Property Renderer As DefaultScrollBarRenderer
        Public Property TabIndex As Integer
    End Class

    Public Class SpreadSkin
    End Class

    Public Class SheetSkin
    End Class

    Public NotInheritable Class DefaultSpreadSkins
        Public Shared ReadOnly Property Classic As New SpreadSkin
    End Class

    Public NotInheritable Class DefaultSkins
        Public Shared ReadOnly Property Classic As New SheetSkin
    End Class

    Public Class GridLine
        Friend ReadOnly Type As GridLineType, Color As Color

        ''' <summary>
        ''' This stub drops the highlight, shadow and width arguments and keeps only the type and
        ''' color, unlike FarPoint's GridLine, which keeps them for drawing the line.
        ''' </summary>
        Public Sub New(type As GridLineType, color As Color, highlight As Color, shadow As Color, width As Integer)
            Me.Type = type : Me.Color = color
        End Sub
    End Class

    Public Class UndoManager
        Public ReadOnly Property UndoList As IList = New ArrayList
        Public ReadOnly Property RedoList As IList = New ArrayList
    End Class

    Public Class Workbook
        Public ReadOnly Property UndoManager As New UndoManager
    End Class

    Public Class CellEventArgs
        Inherits EventArgs
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer

        Friend Sub New(row As Integer, column As Integer)
            Me.Row = row : Me.Column = column
        End Sub
    End Class

    Public Class CellClickEventArgs
        Inherits CellEventArgs
        Public ReadOnly Property RowHeader As Boolean

        Friend Sub New(row As Integer, column As Integer, rowHeader As Boolean)
            MyBase.New(row, column) : Me.RowHeader = rowHeader
        End Sub
    End Class

    Public Class EditorNotifyEventArgs
        Inherits CellEventArgs
        Public ReadOnly Property View As FpSpread

        Friend Sub New(view As FpSpread, row As Integer, column As Integer)
            MyBase.New(row, column) : Me.View = view
        End Sub
    End Class

    Public Class LeaveCellEventArgs
        Inherits CellEventArgs

        Friend Sub New(row As Integer, column As Integer)
            MyBase.New(row, column)
        End Sub
    End Class

    Public Class TextTipFetchEventArgs
        Inherits CellEventArgs
        Public Property TipText As String
        Public Property ShowTip As Boolean
        Public Property WrapText As Boolean

        Friend Sub New(row As Integer, column As Integer, tipText As String, showTip As Boolean)
            MyBase.New(row, column) : Me.TipText = tipText : Me.ShowTip = showTip
        End Sub
    End Class

    Public Class DialogKeyEventArgs
        Inherits KeyEventArgs

        Friend Sub New(keyData As Keys)
            MyBase.New(keyData)
        End Sub
    End Class

    Public Class ClipboardPastedEventArgs
        Inherits EventArgs
        Public ReadOnly Property CellRange As CellRange

        Friend Sub New(range As CellRange)
            CellRange = range
        End Sub
    End Class

    ' Declared for the handlers; this stand-in has no drag-fill or row-drag user interface.
    Public Class DragFillBlockCompletedEventArgs
        Inherits EventArgs
        Public ReadOnly Property RowBegin As Integer
        Public ReadOnly Property RowEnd As Integer
        Public ReadOnly Property ColumnBegin As Integer
        Public ReadOnly Property ColumnEnd As Integer
        Public ReadOnly Property NumberToCopy As Integer
    End Class

    Public Class DragMoveCompletedEventArgs
        Inherits EventArgs
        Public ReadOnly Property FromIndex As Integer
        Public ReadOnly Property ToIndex As Integer
        Public ReadOnly Property Count As Integer
    End Class

End Namespace

Namespace FarPoint.Win.Spread.CellType

    Public MustInherit Class BaseCellType
        Public Overrides Function ToString() As String
            Return [GetType]().Name
        End Function
    End Class

    ' What GetCellType gives for a cell, row and column without a cell type.
    Friend Class GeneralCellType
        Inherits BaseCellType
        Friend Shared ReadOnly Instance As New GeneralCellType
    End Class

    Public Class TextCellType
        Inherits BaseCellType
        Public Property MaxLength As Integer = 255
        Public Property PasswordChar As Char
    End Class

    Public Class ComboBoxCellType
        Inherits BaseCellType
        Public Property Items As String()
    End Class

    ' A two-state button shows TextDown while it is down; a click toggles it.
    Public Class ButtonCellType
        Inherits BaseCellType
        Public Property Text As String
        Public Property TextDown As String
        Public Property TwoState As Boolean
        Public Property TextColor As Color = Color.Black
    End Class

    ' The cell value is a Boolean; text is read as True for "True", "1" or TextTrue.
    Public Class CheckBoxCellType
        Inherits BaseCellType
        Public Property TextTrue As String
        Public Property TextFalse As String
        Public Property ThreeState As Boolean
        Public Property TextAlign As FarPoint.Win.ButtonTextAlign

        Friend Function Parse(text As String) As Boolean
            Return {"True", "1", TextTrue}.Any(Function(t) Not String.IsNullOrEmpty(t) AndAlso String.Equals(t, text, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    Public Class ColorPickerCellType
        Inherits BaseCellType
        Public Property AnyColor As Boolean
        Public Property DropDown As Boolean
        Public Property AllowFullOpen As Boolean
    End Class

    ' The bar shows the cell text read as a number between Minimum and Maximum.
    Public Class ProgressCellType
        Inherits BaseCellType
        Public Property ShowText As Boolean
        Public Property GradientMode As LinearGradientMode
        Public Property FillColor As Color = Color.Blue
        Public Property FillColor2 As Color
        Public Property Minimum As Integer
        Public Property Maximum As Integer = 100
    End Class

End Namespace
