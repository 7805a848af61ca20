' Converts between semicolon-separated command text and the three-field
' GARVIDEX_CommandContentStruct, and declares part of ConfigurationStruct. Parsing fills the
' structure only when the text has exactly three parts, and building joins the fields back with
' ";" only when CommandString is set. The structure groups connection timing, port counts, IP
' settings, the device connection arrays, command and response structures, stopwatches with their
' times, and per-CAN-channel state.
Option Strict Off
Option Explicit On
Imports System.Net.NetworkInformation
Imports FarPoint.Win

Partial Public Class ClassGARVIDEX


    Private Sub GetGARVIDEX_CommandContent(ByVal Command As String, ByRef CommandContent As GARVIDEX_CommandContentStruct)
        ' Surrounding whitespace is trimmed before splitting, so " A;B;C " yields "A", "B" and
        ' "C".
        Dim CommandArray() As String = Command.Trim.Split(CChar(";"))
        ' Any other part count, such as "A;B" or "A;B;C;D", leaves CommandContent as the caller
        ' passed it in.
        If CommandArray.Length = 3 Then
            CommandContent.CommandString = CommandArray(0)
            CommandContent.ReplaceNames = CommandArray(1)
            CommandContent.ReplaceNamesValues = CommandArray(2)
        End If
    End Sub

    ''' <summary>
    ''' Inverse of GetGARVIDEX_CommandContent. The result splits back into the same three fields only if
    ''' none of them contains ";".
    ''' </summary>
    Private Function GetGARVIDEX_CommandContentAsString(ByVal CommandContent As GARVIDEX_CommandContentStruct) As String
        ' Stays empty when CommandString is Nothing, so an unfilled structure converts to "".
        Dim CommandString As String = ""
        If Not IsNothing(CommandContent.CommandString) Then
            ' With fields "A", "B" and "C", this and the next two steps build "A;B;C".
            CommandString = CommandString & CommandContent.CommandString & ";"
            CommandString = CommandString & CommandContent.ReplaceNames.ToString & ";"
            CommandString = CommandString & CommandContent.ReplaceNamesValues.ToString
        End If
        Return CommandString
    End Function

    Partial Public Structure ConfigurationStruct
        'GARVIDEX Config Read Section
        Dim ConnectOnPowerup As Boolean
        Dim ConnectOnPowerupTime As Double
        Dim DisconnectedTime As Double
        Dim ConnectBetweenAttemptTime As Double
        Dim ConnectOnLostConnectionAutomatic As Boolean
        Dim Write_AVTCMDMessages As Boolean
        Dim NoOfExtraAVTs As Integer
        Dim GARVIDEXCnt As Integer
        Dim NoOfDebugAVTs As Integer
        Dim ConnectGARVIDEXNetworkOnStart As Boolean
        Dim DTCsAvailable As Boolean
        Dim BlackBoxAvailable As Boolean
        Dim NoOfDebugExtraAVTs As Integer
        Dim NoOfAVTsPerDut As Integer
        Dim NoOfCANPortsPerGARVIDEX As Integer
        Dim NoOfLINPortsPerGARVIDEX As Integer
        Dim MaxNoOfCANPortsPerGARVIDEX As Integer
        Dim MaxNoOfLINPortsPerGARVIDEX As Integer
        Dim GARVIDEXExtraCnt As Integer
        Dim NoOfCANPortsPerExtraGARVIDEX As Integer
        Dim DisablePeriodicsBeforeSendFlg As Boolean
        Dim DisableMultiframePacketDetection As Boolean
        Dim IpAddresses As String
        Dim IpAddressesSaved As String
        Dim IPPort As Integer
        Dim IpAddressesExtra As String
        Dim IPPortExtra As Integer
        Dim UseIpAddressAfterDUTsForGARVIDEXExtraFlg As Boolean
        Dim InitializeRcvMsgTime As Double
        Dim CommandsInBetweenTime As Double

        Dim NetworkStateChangedFlg As Boolean
        Dim AllDUTInfoTheSameForAVTs As Boolean

        Dim GARVIDEXModelType As GARVIDEXModelTypes
        Dim GARVIDEXExtraModelType As GARVIDEXModelTypes

        '*************************************************************
        'GARVIDEX Connection Array
        Dim GARVIDEX(,) As GARVIDEXStruct
        Dim GARVIDEXExtra() As GARVIDEXStruct
        'GARVIDEX Command Read Section
        Dim CMD As GARVIDEX_CMDStruct
        Dim RES As GARVIDEX_RESStruct
        Dim CAN_CMD As CAN_CMDStruct
        Dim CAN_RES As CAN_RESStruct
        Dim LIN_CMD As LIN_CMDStruct
        Dim KLINE_CMD As KLINE_CMDStruct
        ''' <summary>
        ''' Each Stopwatch here is paired with the Double declared right after it.
        ''' </summary>
        Dim CTLUpdateTimer As Stopwatch
        Dim CTLUpdateTime As Double

        Dim CTLPWMUpdateTimer As Stopwatch
        Dim CTLPWMUpdateTime As Double

        Dim CTLExtraUpdateTimer As Stopwatch
        Dim CTLExtraUpdateTime As Double

        Dim DisplayAVTCMDMessageTraffic As Boolean

        ''' <summary>
        ''' One transmit buffer value for each CAN channel from 0 to 3, matching the four ISO15765
        ''' fields below.
        ''' </summary>
        Dim GARVIDEX423BufferXmitBufferObjectCAN0 As Integer
        Dim GARVIDEX423BufferXmitBufferObjectCAN1 As Integer
        Dim GARVIDEX423BufferXmitBufferObjectCAN2 As Integer
        Dim GARVIDEX423BufferXmitBufferObjectCAN3 As Integer

        Dim ISO15765CAN0 As ISO15765CANStruct
        Dim ISO15765CAN1 As ISO15765CANStruct
        Dim ISO15765CAN2 As ISO15765CANStruct
        Dim ISO15765CAN3 As ISO15765CANStruct

    End Structure


End Class
