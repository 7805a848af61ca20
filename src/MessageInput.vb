''' <summary>
''' A form that hosts a SpreadSheetInput control filling its tlpMessageInput panel, loads either the
''' caller's input array or the library's example array into it, and sets it up. The constructor
''' applies the title, optional size, control box and topmost settings. When the form is not created
''' topmost, it sets a one-time flag that the Activated handler uses to raise the window once.
''' Control creation and title updates are marshalled to the UI thread through the private
''' delegates.
''' </summary>
Public Class MessageInput
#Region "..Declarations.."
    Public info As Infostruct

    Public Structure Infostruct
        ''' <summary>
        ''' Set by the constructor only when the form is not topmost, and cleared on the first
        ''' activation, so the raise happens once.
        ''' </summary>
        Dim BringToTop As Boolean
        ''' <summary>
        ''' Holds the control added to tlpMessageInput; it is Nothing until
        ''' AddSpreadSheetInput_Invoke has run.
        ''' </summary>
        Dim SpreadInput As SpreadSheetInput
    End Structure
#End Region

#Region "..Methods..Public"
    Public Sub New(ByVal InputArray As SpreadSheetInput.InfoStruct.InputArrayStruct, Optional ByVal Title As String = "MessageInput", Optional ByVal Height As Integer = -1, Optional ByVal Width As Integer = -1, Optional ByVal ShowExample As Boolean = False, Optional ByVal ControlBox As Boolean = True, Optional TopMost As Boolean = False)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = Title

        ' Height and Width default to -1, so zero or negative values keep the designer size and
        ' only positive ones override it.
        If Height > 0 Then
            Me.Height = Height
        End If

        If Width > 0 Then
            Me.Width = Width
        End If

        Me.ControlBox = ControlBox
        Me.TopMost = TopMost

        If Not TopMost Then
            info.BringToTop = True
        End If

        ' This must run before the InputArray assignment below, because it is what fills
        ' info.SpreadInput.
        AddSpreadSheetInput_Invoke()

        If ShowExample Then
            'Der Beispiel-Array wird über die zentrale SpreadSheetInput Dll geladen
            info.SpreadInput.Info.InputArray = info.SpreadInput.ExampleInputArray()
        Else
            ' With ShowExample set, the passed InputArray is ignored and the example array is used
            ' instead.
            info.SpreadInput.Info.InputArray = InputArray
        End If

        'Die zentrale SpreadSheet Control Library wird aufgerufen
        info.SpreadInput.SetupSpreadSheetInputForm(Nothing, True, 0, 0)

        ' The example offers the context menu's items that have handlers: rows and clipboard.
        If ShowExample Then
            Dim MenuItems As New SpreadSheetInput.ContextMenuItemsStruct
            MenuItems.Initialize()
            MenuItems.MenuEnabled = True
            MenuItems.InsertRowsToolStripMenuItem.Visible = True
            MenuItems.InsertRowWSelectionToolStripMenuItem.Visible = True
            MenuItems.InsertRowsWSelectionToolStripMenuItem.Visible = True
            MenuItems.DeleteRowsToolStripMenuItem.Visible = True
            MenuItems.CopyToolStripMenuItem1.Visible = True
            MenuItems.CutToolStripMenuItem1.Visible = True
            MenuItems.PasteToolStripMenuItem1.Visible = True
            MenuItems.PasteInsertToolStripMenuItem1.Visible = True
            info.SpreadInput.UpdateContextMenuItems_Invoke(MenuItems)
        End If

    End Sub

    Public Sub UpdateTitle_Invoke(ByVal Title As String)
        ' Invoke blocks until the UI thread runs the delegate. Any exception from it is swallowed,
        ' so a failed call leaves the title unchanged.
        If Me.InvokeRequired Then
            Dim d As New dUpdateTitle_Invoke(AddressOf UpdateTitle_Invoke)
            Try
                Me.Invoke(d, New Object() {Title})
            Catch ex As Exception

            End Try
        Else
            Me.Text = Title
            ' Update repaints the invalidated title area at once instead of waiting for the next
            ' paint message.
            Me.Update()
        End If
    End Sub

#End Region

#Region "..Methods..Private"

    Private Sub AddSpreadSheetInput_Invoke()
        If Me.InvokeRequired Then
            Dim d As New dAddSpreadSheetInput_Invoke(AddressOf AddSpreadSheetInput_Invoke)
            Try
                Me.Invoke(d, New Object() {})
            Catch ex As Exception

            End Try
        Else
            'Die zentrale SpreadSheetInput Dll wird hier hinzugefügt
            Me.tlpMessageInput.Controls.Add(New SpreadSheetInput(True))
            ' Index 0 is the new control only if the panel held no other control before it was
            ' added.
            info.SpreadInput = Me.tlpMessageInput.Controls(0)
            info.SpreadInput.Dock = DockStyle.Fill
        End If
    End Sub

    Public Sub ExampleHandleInputArrayDialog()
        'PARAM.:  -
        'RETURN.: -

        With info.SpreadInput.Info.InputArray
            ' AndAlso stops evaluation when no cell is activated (row or column below zero), so
            ' Cells is never indexed with -1.
            If .Controls.ActivatedRow >= 0 AndAlso .Controls.ActivatedColumn >= 0 AndAlso .Controls.Array.Cells(.Controls.ActivatedRow, .Controls.ActivatedColumn).Operation.Activated Then

            Select Case .Controls.ActivatedRow              'Switch for known ID's
                Case 0
                    Select Case .Controls.ActivatedColumn

                        Case Else

                    End Select


                Case 1
                    Select Case .Controls.ActivatedColumn

                        Case Else

                    End Select
                Case Else

            End Select

            End If

        End With

    End Sub

    ''' <summary>
    ''' Setting TopMost on and then off, with DoEvents in between, raises the window to the front
    ''' without leaving it topmost.
    ''' </summary>
    Private Sub MessageInput_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If info.BringToTop Then
            info.BringToTop = False
            TopMost = True
            Application.DoEvents()
            TopMost = False
        End If
    End Sub

    Private Sub BringToFront_Invoke()
        If Me.InvokeRequired Then
            Dim d As New dBringToFront_Invoke(AddressOf BringToFront_Invoke)
            Try
                Me.Invoke(d, New Object() {})
            Catch ex As Exception

            End Try
        Else
            TopMost = True
            Application.DoEvents()
            TopMost = False
        End If
    End Sub


#End Region

#Region "..(Worker)-Delegates.."
    ''' <summary>
    ''' These signatures match their methods, so Invoke can call each method again on the UI thread.
    ''' </summary>
    Private Delegate Sub dAddSpreadSheetInput_Invoke()
    Private Delegate Sub dBringToFront_Invoke()
    Private Delegate Sub dUpdateTitle_Invoke(ByVal Title As String)
#End Region
End Class
