' Queues a reset command for a GARVIDEX unit through its command handler. Each function looks up
' the reset command bytes for the current model in the database configuration. It fills an error
' record describing the command, then passes the bytes, the description, that record and the
' configured reset time to the unit's send queue. The main-unit variant picks the unit from a
' table indexed by Idx and OffsetOfDUTIdx, while the extra-unit variant indexes by Idx only.
' Neither function sends anything itself, so the result only reports whether looking up or queuing
' threw an exception.
Option Strict Off
Option Explicit On
Imports System.IO.Ports
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Partial Public Class ClassGARVIDEX

#Region "Communication"
    Partial Public Class ClassCOMHandler

        ''' <summary>
        ''' Returns code 0 when the lookup and queuing finish without an exception, or -3644 with
        ''' the exception text when any step throws.
        ''' </summary>
        Public Function SendGARVIDEXReset(ByVal GARVIDEX As GARVIDEXParametersStruct) As ErrorCode
            Dim SubRoutineName As String = "SendGARVIDEXReset"
            Dim CAN_CMD As Byte() = Nothing
            Dim CAN_CMD_Length As Integer = 0
            Dim CMDContentInfo As GARVIDEX_CommandContentStruct
            Dim CMDContentDescription As String = ""
            ' MessageFormat wraps Message in a "GARVIDEX CAN CMD" prefix, so Message holds only
            ' the unit indices and command details.
            Dim ReturnError As New ErrorCode With {
                .SubRoutine = SubRoutineName,
                .MessageFormat = "Error: GARVIDEX CAN CMD: {0}",
                .Code = 0,
                .Message = ""
                }

            Try
                CMDContentDescription = "Reset GARVIDEX Device"
                CMDContentInfo = Configuration.CMD.Reset
                ' The lookup gets the reset command entry plus an empty string and zero as extra
                ' arguments, and is expected to fill CAN_CMD and CAN_CMD_Length. When it returns
                ' False, nothing is queued and the function still returns 0.
                If (DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, CMDContentInfo, "", 0, CAN_CMD, CAN_CMD_Length)) Then
                    ' Code -3643 and this message are set before queuing, so the record handed to
                    ' the queue describes this reset command, including its command string.
                    ReturnError.Code = -3643
                    ReturnError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " " &
                                          "GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " " &
                                          "Description: " & CMDContentDescription & " " &
                                          "DataContent: " & CMDContentInfo.CommandString
                    ' The last argument is DBConfiguration.GARVIDEXResetTime, a configured value
                    ' rather than one taken from the command entry.
                    Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, CAN_CMD, CAN_CMD_Length, CMDContentDescription, ReturnError, DBConfiguration.GARVIDEXResetTime)
                End If

                ' The returned record is reset to success after queuing, so the caller sees code 0
                ' whether or not a command was queued.
                ReturnError.Code = 0
                ReturnError.Message = ""

            Catch ex As Exception
                ' The message is rebuilt from the indices here, so an exception thrown while
                ' indexing Configuration still reports which unit was addressed.
                ReturnError.Code = -3644
                ReturnError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " " &
                                      "GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " " &
                                      "Description: " & TesterCommonFunctions.ExceptionToString(ex)
            End Try

            SendGARVIDEXReset = ReturnError
        End Function

        ''' <summary>
        ''' Same as SendGARVIDEXReset, but the command goes to the extra unit chosen by Idx alone.
        ''' OffsetOfDUTIdx only appears in the messages.
        ''' </summary>
        Public Function SendExtraGARVIDEXReset(ByVal GARVIDEX As GARVIDEXParametersStruct) As ErrorCode
            Dim SubRoutineName As String = "SendExtraGARVIDEXReset"
            Dim CAN_CMD As Byte() = Nothing
            Dim CAN_CMD_Length As Integer = 0
            Dim CMDContentInfo As GARVIDEX_CommandContentStruct
            Dim CMDContentDescription As String = ""
            Dim ReturnError As New ErrorCode With {
                .SubRoutine = SubRoutineName,
                .MessageFormat = "Error: GARVIDEX CAN CMD: {0}",
                .Code = 0,
                .Message = ""
                }

            Try
                CMDContentDescription = "Reset GARVIDEX Device"
                CMDContentInfo = Configuration.CMD.Reset
                ' This lookup is the same as in SendGARVIDEXReset, with the same arguments.
                If (DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, CMDContentInfo, "", 0, CAN_CMD, CAN_CMD_Length)) Then
                    ReturnError.Code = -3643
                    ReturnError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " " &
                                          "GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " " &
                                          "Description: " & CMDContentDescription & " " &
                                          "DataContent: " & CMDContentInfo.CommandString
                    ' Any exception here, such as one from an Idx outside the GARVIDEXExtra table,
                    ' is caught and returned as -3644.
                    ClassGARVIDEX.Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, CAN_CMD, CAN_CMD_Length, CMDContentDescription, ReturnError, DBConfiguration.GARVIDEXResetTime)
                End If

                ' As in the main-unit variant, success is returned whether or not the lookup
                ' produced a command.
                ReturnError.Code = 0
                ReturnError.Message = ""

            Catch ex As Exception
                ReturnError.Code = -3644
                ReturnError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " " &
                                      "GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " " &
                                      "Description: " & TesterCommonFunctions.ExceptionToString(ex)
            End Try

            SendExtraGARVIDEXReset = ReturnError
        End Function

    End Class
#End Region

End Class
