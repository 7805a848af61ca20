' Declares this partial class's state, one value shared by all instances plus per-instance fields,
' and three events for notifying handlers.
Imports System.Windows.Forms
Imports System.Drawing
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports System.Drawing.Drawing2D
Partial Public Class SpreadSheetInput

#Region " Global Variables "
    ''' <summary>
    ''' Shared, so every instance reads and writes the same value.
    ''' </summary>
    Public Shared ErrorListRowDescription As String
    Public Info As InfoStruct
    Private _ESCKeyClosesParentForm As Boolean
#End Region

#Region " Events "

    Public Event EditSpreadCheckBoxClickEvent As EditSpreadCheckBoxClickEventEventHandler
    Public Event EditSpreadButtonClickEvent As EditSpreadButtonClickEventEventHandler
    Public Event EditSpreadKeyUpEvent As EditSpreadKeyUpEventEventHandler

#End Region

End Class
