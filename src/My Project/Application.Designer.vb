Namespace My
    Partial Friend Class MyApplication
        ''' <summary>
        ''' TestForm is the program's main window.
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.SoldaBex.TestForm
        End Sub
    End Class
End Namespace
