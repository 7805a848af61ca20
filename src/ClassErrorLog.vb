''' <summary>
''' The sink of TestForm.TestInfo.LogApplicationError: formats each reported error and hands it to
''' the application log.
''' </summary>
Public Class ClassErrorLog
    Public Enum MiscErrorCodes
        ApplicationError = ErrorMessages.Code.App.E9015
    End Enum

    Private ReadOnly _Log As ApplicationLogControl

    Public Sub New(ByVal Log As ApplicationLogControl)
        _Log = Log
    End Sub

    Public Sub AddErrorEntry(ByVal SubRoutine As String, ByVal Code As Integer, ByVal MessageFormat As String, ByVal Message As String)
        Dim Text As String
        Try
            Text = String.Format(MessageFormat, Message)
        Catch ex As FormatException
            ' A template with more placeholders than the one message.
            Text = MessageFormat & " " & Message
        End Try
        _Log.PutDataApplicationLog(Code, SubRoutine, Text)
    End Sub
End Class
