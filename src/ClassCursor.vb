''' <summary>
''' Keeps one shared object that saves the Windows Forms cursor, switches to the wait cursor and
''' later puts the saved cursor back. Callers get the object through Instance, which creates it
''' under a lock on first use. They then pass a SetCursorTypes value to SetWindowsFormsCursorType.
''' The saved cursor lives in SaveCursorCurrent, so a save has to come before a restore, and Nothing
''' there means no cursor is held.
''' </summary>
Public Class ClassCursor
    Implements IDisposable
    Private disposed As Boolean = False
    Private Shared obj As ClassCursor = Nothing
    Private Shared ReadOnly SyncRoot As Object = New Object()
    Public Enum SetCursorTypes
        Unknown
        SaveCursorCurrent
        SaveCursorCurrentAndSetWaitCursor
        SetWaitCursor
        RestoreCurrentCursor
        ClearSaveCursorCurrent
        RestoreCurrentCursorAndClearSaveCursorCurrent
    End Enum
    Public Shared Function Instance() As ClassCursor
        SyncLock SyncRoot
            If obj Is Nothing Then
                obj = New ClassCursor()
            End If
            Instance = obj
        End SyncLock
    End Function
    ''' <summary>
    ''' Being Protected, the constructor leaves Instance as the only way in from outside the class
    ''' and its subclasses.
    ''' </summary>
    Protected Sub New()
        SaveCursorCurrent = Nothing
    End Sub
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposed Then
            ' Clearing the shared obj makes the next Instance call build a fresh object whose
            ' saved cursor is Nothing.
            If disposing Then
                ' Free other state (managed objects).
                obj = Nothing
            End If
        End If
        Me.disposed = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    Public Property SaveCursorCurrent As Cursor
    Public Sub SetWindowsFormsCursorType(SetCursorType As SetCursorTypes)
        ' Unknown matches no case, so passing it does nothing.
        Select Case SetCursorType
            Case SetCursorTypes.SaveCursorCurrent
                SaveCursorCurrent = Cursor.Current
            Case SetCursorTypes.SaveCursorCurrentAndSetWaitCursor
                ' Saves only when nothing is held, so nested calls keep the outermost cursor. Two
                ' calls in a row save the cursor that was current before the first call, and one
                ' RestoreCurrentCursorAndClearSaveCursorCurrent brings that cursor back.
                If IsNothing(SaveCursorCurrent) Then
                    SaveCursorCurrent = Cursor.Current
                    SetWaitCursor()
                Else
                    SetWaitCursor()
                End If
            Case SetCursorTypes.SetWaitCursor
                SetWaitCursor()
            ' Leaves SaveCursorCurrent set, so the same cursor can be restored again later;
            ' nothing happens if none was saved.
            Case SetCursorTypes.RestoreCurrentCursor
                If Not IsNothing(SaveCursorCurrent) Then
                    Cursor.Current = SaveCursorCurrent
                End If
            Case SetCursorTypes.ClearSaveCursorCurrent
                SaveCursorCurrent = Nothing
            Case SetCursorTypes.RestoreCurrentCursorAndClearSaveCursorCurrent
                If Not IsNothing(SaveCursorCurrent) Then
                    Cursor.Current = SaveCursorCurrent
                    SaveCursorCurrent = Nothing
                End If
        End Select
    End Sub
    Private Sub SetWaitCursor()
        If System.Windows.Forms.Cursor.Current <> Cursors.WaitCursor Then
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor 'set to wait cursor
        End If
    End Sub
End Class
