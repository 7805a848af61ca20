' Manages the TCP link to one GARVIDEX adapter, which is either a slot in the two-dimensional
' Configuration.GARVIDEX table or an entry in the Configuration.GARVIDEXExtra list. The
' constructor chooses the slot, initializes CAN and LIN state, starts the writer and reader
' threads, creates the display queues and builds the two log headers. Connect and Disconnect open
' or tear down the TcpClient and its stream. They keep the shared configuration entry's flags
' (isInConnect, nwIsCreated, ErrorFlg, DeviceStatusFlg and others) in step and raise
' NetworkStateChangedFlg. Disconnect stops both threads before closing the stream, and a
' first-time Connect starts them again. Display code drains the queues through the count and
' dequeue functions, and the setters switch traffic logging and display.
Option Strict Off
Option Explicit On

Imports System.Threading
Imports System.Management
Imports System.IO.Ports
Imports System.Net.Sockets
Imports System.Runtime.CompilerServices

Imports FarPoint
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports System.Data.SqlClient

Partial Class ClassGARVIDEX
    ' COM Handler class
    Partial Class ClassCOMHandler
#Region "Class Variables"

        ''' <summary>
        ''' The constructor appends data-byte columns to this field, so its final width depends on
        ''' the model type.
        ''' </summary>
        Public HeaderCOMLog As String = "Date,Time,DUTIdx,GARVIDEXOffsetOfDUTIdx,Port Name,Xmit/Rcv,ID (PID),EDL,BRS"
        ''' <summary>
        ''' Matches HeaderCOMLog except that the ID column has no "(PID)" label.
        ''' </summary>
        Public GARVIDEXHeaderCOMLog As String = "Date,Time,DUTIdx,GARVIDEXOffsetOfDUTIdx,Port Name,Xmit/Rcv,ID,EDL,BRS"

        ''' <summary>
        ''' These are stateless Object instances, so their only use is as identities for SyncLock.
        ''' </summary>
        Dim CANWriteSync As New Object
        Dim CANReadSync As New Object
        ''' <summary>
        ''' All traffic flags start False, so nothing is logged or displayed until one of the
        ''' setters below turns it on.
        ''' </summary>
        Dim LogCOMTraffic As Boolean = False
        Dim DisplayCOMTraffic As Boolean = False
        Dim LogProtectedItems As Boolean = False
        Dim LogExtraCOMTraffic As Boolean = False 'Core voltages
        Dim RcvMsgHoldSync As New Object

#End Region
#Region "COM Log functions"
        ''' <summary>
        ''' Each setter only stores its flag and changes no other state, so the new value applies
        ''' the next time the flag is read.
        ''' </summary>
        Public Sub SetLogCOMTraffic(ByVal state As Boolean)
            LogCOMTraffic = state
        End Sub
        Public Sub SetLogExtra_COMTraffic(ByVal state As Boolean)
            LogExtraCOMTraffic = state
        End Sub
        Public Sub SetDisplayCOMTraffic(ByVal state As Boolean)
            DisplayCOMTraffic = state
        End Sub
        Public Sub SetLogProtectedItems(ByVal state As Boolean)
            LogProtectedItems = state
        End Sub
#End Region
#Region "Queue Functions"
        'Clear both queues
        Public Sub ClearDisplayCOMQueue()
            ' Both queues are synchronized wrappers, so a Clear here is serialized against
            ' enqueues from other threads.
            DisplayMsgCOMQueue.Clear()
        End Sub
        Public Sub ClearDisplayAVTCMDMessageTrafficQueue()
            DisplayAVTCMDMessageTrafficQueue.Clear()
        End Sub
#End Region
#Region "COM Function"
        Public Function SetLINCommandNextSendIdx(ByVal LINCommandNextSendIdx As Integer) As Boolean
            ' Only indexes in the range 0 to LINMsgCommandsArray1DimLen - 1 are stored. For
            ' example, with a length of 10, index 9 is stored and True is returned. Index 10 or -1
            ' leaves NextSendIdx unchanged and returns the function's default of False.
            If (LINCommandNextSendIdx >= 0) AndAlso (LINCommandNextSendIdx < DBConfiguration.LINMsgCommandsArray1DimLen) Then
                _LIN.Command.NextSendIdx = LINCommandNextSendIdx
                SetLINCommandNextSendIdx = True
            End If
        End Function
        ''' <summary>
        ''' An offset of -1 marks an extra adapter: DUTIdx then becomes _GARVIDEXExtraIdx and _GARVIDEXIdx is
        ''' -1, so every later method picks the GARVIDEXExtra branch instead of the GARVIDEX(idx, offset)
        ''' branch.
        ''' </summary>
        Public Sub New(ByVal DUTIdx As Integer, ByVal GARVIDEXOffsetOfDUTIdx As Integer)
            ' These defaults select the table slot. For example, New(2, 0) leaves
            ' _GARVIDEXExtraIdx at -1 and addresses GARVIDEX(2, 0), while New(2, -1) is swapped by
            ' the check below.
            _GARVIDEXExtraIdx = -1
            _GARVIDEXIdx = DUTIdx
            _GARVIDEXOffsetOfDUTIdx = GARVIDEXOffsetOfDUTIdx

            If GARVIDEXOffsetOfDUTIdx = -1 Then
                _GARVIDEXExtraIdx = DUTIdx
                _GARVIDEXIdx = -1
            End If

            ' CAN and LIN state is initialized before OpenThreads, so the new threads start
            ' against prepared state.
            _CAN.Initialize()
            _LIN.Initialize()

            ' The threads start here, before any connection exists. A later call from Connect is a
            ' no-op while both Thread references are still set.
            OpenThreads()

            DisplayMsgCOMQueue = Queue.Synchronized(New Queue)
            DisplayAVTCMDMessageTrafficQueue = Queue.Synchronized(New Queue)

            ' The field is passed ByRef, so the appended columns extend HeaderCOMLog itself.
            AddDataToHeaderByGARVIDEXModelType(HeaderCOMLog)
            AddDataToHeaderByGARVIDEXModelType(GARVIDEXHeaderCOMLog)
        End Sub
        Public Sub OpenThreads()
            ' Each thread is created only when its reference is Nothing, so repeated calls never
            ' spawn duplicates. CloseThreads clears both references so that this method can create
            ' fresh threads later.
            If IsNothing(_WThread.Thread) Then
                _WThread.Initialize()
                _WThread.Thread = New Thread(New ThreadStart(AddressOf WriterThread))
                ' The name joins the index and the offset. Slot (3, 1) gives "CANHandlerW31", and
                ' an extra adapter, with index -1 and offset -1, gives "CANHandlerW-1-1".
                _WThread.Thread.Name = "CANHandlerW" & _GARVIDEXIdx.ToString & _GARVIDEXOffsetOfDUTIdx.ToString
                _WThread.Thread.Start()
            End If
            If IsNothing(_RThread.Thread) Then
                _RThread.Initialize()
                _RThread.Thread = New Thread(New ThreadStart(AddressOf ReaderThread))
                _RThread.Thread.Name = "CANHandlerR" & _GARVIDEXIdx.ToString & _GARVIDEXOffsetOfDUTIdx.ToString
                _RThread.Thread.Start()
            End If
        End Sub
        Public Sub CloseThreads()
            ' This block is entered when at least one thread exists.
            If (Not IsNothing(_WThread.Thread)) OrElse (Not IsNothing(_RThread.Thread)) Then
                Dim sw As Stopwatch = Stopwatch.StartNew()
                ' Both threads are signalled through Kill. The loop then polls every 10 ms until
                ' neither reports isActive, or until ThreadTerminationWaitTime seconds pass. With
                ' a value of 5, it gives up after about 5 s.
                _WThread.Kill = True
                _RThread.Kill = True
                While ((Not IsNothing(_WThread.Thread)) AndAlso _WThread.isActive) OrElse ((Not IsNothing(_RThread.Thread)) AndAlso _RThread.isActive)
                    If (sw.Elapsed.TotalSeconds() >= DBConfiguration.ThreadTerminationWaitTime) Then
                        Exit While
                    End If
                    System.Threading.Thread.Sleep(10)
                End While
                sw.Stop()
                ' The references are cleared even when the wait timed out, so OpenThreads will
                ' then create new threads whether or not the old ones have ended.
                _WThread.Thread = Nothing
                _RThread.Thread = Nothing
            End If
        End Sub
        Public Function Connect() As Boolean
            Dim MethodName As String = "Connect"

            ' Connect returns True only when a first-time connection succeeds. Reconnects,
            ' rejected calls and failures all return False.
            Connect = False
            ' isInConnect acts as a guard. A call made while another connect is in progress, or
            ' with an index beyond GARVIDEXCnt, returns False at once and leaves that slot's
            ' attempt timer untouched. If neither branch matches, no guard is taken and the Try
            ' and the final block both do nothing.
            If _GARVIDEXIdx >= 0 AndAlso _GARVIDEXOffsetOfDUTIdx >= 0 Then
                If _GARVIDEXIdx < Configuration.GARVIDEXCnt AndAlso Not Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).isInConnect Then
                    Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).isInConnect = True
                Else
                    Return Connect
                End If
            ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso _GARVIDEXExtraIdx >= 0 AndAlso _GARVIDEXOffsetOfDUTIdx = -1 Then
                If _GARVIDEXExtraIdx < Configuration.GARVIDEXExtraCnt AndAlso Not Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).isInConnect Then
                    Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).isInConnect = True
                Else
                    Return Connect
                End If
            End If
            Try
                If _GARVIDEXIdx >= 0 AndAlso _GARVIDEXOffsetOfDUTIdx >= 0 Then
                    ' The first-time path needs no live client and nwIsCreated still False.
                    If _GARVIDEXIdx < Configuration.GARVIDEXCnt AndAlso (IsNothing(_Client) OrElse Not _Client.Connected) AndAlso Not Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).nwIsCreated Then
                        _Client = New TcpClient() ' Setup client for new connection.
                        _Client.Connect(Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).IPAddress, Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).IPPort) ' Connect to the remote GARVIDEX.
                        _Port = _Client.GetStream()
                        ' The configured times are in seconds and are converted to milliseconds.
                        ' For example, a NetworkReadTime of 5 gives a 5000 ms read timeout.
                        _Port.ReadTimeout = DBConfiguration.NetworkReadTime * 1000
                        _Port.WriteTimeout = DBConfiguration.NetworkWriteTime * 1000
                        ' Marks the link as created, clears any previous error, flags the device
                        ' as present and clears the pending connect requests.
                        Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).nwIsCreated = True
                        Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).ErrorFlg = False
                        Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).DeviceStatusFlg = True
                        Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).PowerUpConnectedFlg = True
                        Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).ConnectFlg = False
                        Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).ConnectForceFlg = False
                        Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).DisconnectedBySystemFlg = False

                        ' Recreates the threads if a Disconnect has cleared them. Otherwise this
                        ' call does nothing.
                        OpenThreads()
                        Configuration.NetworkStateChangedFlg = True
                        Connect = True
                        ' Exit Try skips the reconnect block below. nwIsCreated is now True, so
                        ' that block would otherwise match and replace the socket just opened.
                        Exit Try
                    End If
                    ' The reconnect path runs when a client exists and nwIsCreated is True. Both
                    ' branches close the client and open a new one in the same way, so the socket
                    ' is replaced whether or not it was connected. Flags are left as they are, the
                    ' threads are not restarted and Connect stays False.
                    If _GARVIDEXIdx < Configuration.GARVIDEXCnt AndAlso Not IsNothing(_Client) AndAlso Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).nwIsCreated Then
                        If Not _Client.Connected Then
                            'reconnect the socket
                            _Client.Close()
                            _Client = New TcpClient() ' Setup client for new connection.
                            _Client.Connect(Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).IPAddress, Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).IPPort) ' Connect to the remote GARVIDEX.
                            _Port = _Client.GetStream()
                        Else
                            'close and reconnect the socket
                            _Client.Close()
                            _Client = New TcpClient() ' Setup client for new connection.
                            _Client.Connect(Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).IPAddress, Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).IPPort) ' Connect to the remote GARVIDEX.
                            _Port = _Client.GetStream()
                        End If
                        ' A new NetworkStream starts with infinite timeouts, so the configured
                        ' values must be applied again.
                        _Port.ReadTimeout = DBConfiguration.NetworkReadTime * 1000
                        _Port.WriteTimeout = DBConfiguration.NetworkWriteTime * 1000
                        Configuration.NetworkStateChangedFlg = True
                    End If
                ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso _GARVIDEXExtraIdx >= 0 AndAlso _GARVIDEXOffsetOfDUTIdx = -1 Then
                    ' Extra-adapter first-time connection. It sets the same timeouts and state
                    ' flags as the GARVIDEX path.
                    If (IsNothing(_Client) OrElse Not _Client.Connected) AndAlso Not Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).nwIsCreated Then
                        _Client = New TcpClient() ' Setup client for new connection.
                        _Client.Connect(Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).IPAddress, Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).IPPort) ' Connect to the remote GARVIDEX.
                        _Port = _Client.GetStream()
                        _Port.ReadTimeout = DBConfiguration.NetworkReadTime * 1000
                        _Port.WriteTimeout = DBConfiguration.NetworkWriteTime * 1000
                        Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).nwIsCreated = True
                        Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).ErrorFlg = False
                        Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).DeviceStatusFlg = True
                        Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).PowerUpConnectedFlg = True
                        Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).ConnectFlg = False
                        Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).ConnectForceFlg = False
                        Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).DisconnectedBySystemFlg = False

                        OpenThreads()
                        Configuration.NetworkStateChangedFlg = True
                        Connect = True
                        Exit Try
                    End If
                    ' Extra-adapter reconnect. As on the GARVIDEX path, Connect stays False here.
                    If Not IsNothing(_Client) AndAlso Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).nwIsCreated Then
                        If Not _Client.Connected Then
                            'reconnect the socket
                            _Client.Close()
                            _Client = New TcpClient() ' Setup client for new connection.
                            _Client.Connect(Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).IPAddress, Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).IPPort) ' Connect to the remote GARVIDEX.
                            _Port = _Client.GetStream()
                        Else
                            'close and reconnect the socket
                            _Client.Close()
                            _Client = New TcpClient() ' Setup client for new connection.
                            _Client.Connect(Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).IPAddress, Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).IPPort) ' Connect to the remote GARVIDEX.
                            _Port = _Client.GetStream()
                        End If
                        _Port.ReadTimeout = DBConfiguration.NetworkReadTime * 1000
                        _Port.WriteTimeout = DBConfiguration.NetworkWriteTime * 1000
                        Configuration.NetworkStateChangedFlg = True
                    End If
                End If
            Catch ex As Exception
                ' Each failure stores the message. An application error entry (code -3000 for the
                ' table, -3001 for extra adapters) is written only when ErrorFlg was clear.
                ' Repeated failures therefore log once until a successful first-time connect or a
                ' Disconnect clears ErrorFlg.
                If _GARVIDEXIdx >= 0 AndAlso _GARVIDEXOffsetOfDUTIdx >= 0 Then
                    Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).ErrorMsg = "Error: Network Connection: Msg: " & TesterCommonFunctions.ExceptionToString(ex)
                    If Not Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).ErrorFlg Then
                        Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).ErrorFlg = True
                        TestForm.TestInfo.LogApplicationError.AddErrorEntry(MethodName, -3000, "Error: GARVIDEX Network: {0}", Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).ErrorMsg)
                    End If
                ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso _GARVIDEXExtraIdx >= 0 AndAlso _GARVIDEXOffsetOfDUTIdx = -1 Then
                    Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).ErrorMsg = "Error: Network Connection: Msg: " & TesterCommonFunctions.ExceptionToString(ex)
                    If Not Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).ErrorFlg Then
                        Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).ErrorFlg = True
                        TestForm.TestInfo.LogApplicationError.AddErrorEntry(MethodName, -3001, "Error: GARVIDEX Network: {0}", Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).ErrorMsg)
                    End If
                End If
                ' The network-state flag is raised on failure too, so observers also see failed
                ' attempts.
                Configuration.NetworkStateChangedFlg = True
            End Try
            ' This block runs after both success and failure. It restarts the between-attempt
            ' timer and releases isInConnect. The early returns above skip it, so a rejected call
            ' cannot release another call's guard.
            If _GARVIDEXIdx >= 0 AndAlso _GARVIDEXOffsetOfDUTIdx >= 0 Then
                Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).ConnectBetweenAttemptTimer = Stopwatch.StartNew()
                Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).isInConnect = False
            ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso _GARVIDEXExtraIdx >= 0 AndAlso _GARVIDEXOffsetOfDUTIdx = -1 Then
                Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).ConnectBetweenAttemptTimer = Stopwatch.StartNew()
                Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).isInConnect = False
            End If
        End Function
        Public Function Disconnect() As Boolean
            Dim MethodName As String = "Disconnect"

            ' Disconnect returns True only when a created connection was torn down. It returns
            ' False when nwIsCreated was already False, when the table index is out of range, or
            ' when an exception occurred.
            Disconnect = False
            Try
                ' The threads are stopped before _Port is closed and disposed, and this happens
                ' even when no connection exists.
                CloseThreads()
                If _GARVIDEXIdx >= 0 AndAlso _GARVIDEXOffsetOfDUTIdx >= 0 Then
                    If _GARVIDEXIdx < Configuration.GARVIDEXCnt Then
                        ' Without nwIsCreated nothing is closed and no flags change. The method
                        ' falls through to return False, with the threads already stopped.
                        If Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).nwIsCreated Then
                            _Port.Close()
                            _Port.Dispose()
                            _Client.Close()
                            ' Clearing nwIsCreated makes the next Connect take the first-time
                            ' path, which restarts the threads.
                            Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).nwIsCreated = False
                            Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).DeviceStatusFlg = False
                            Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).InitializedFlg = False
                            Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).Altered = False
                            ' A set DisconnectFlg is consumed and ErrorFlg is left as it is.
                            ' Without it, ErrorFlg is cleared, so the next Connect failure is
                            ' logged again.
                            If Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).DisconnectFlg Then
                                Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).DisconnectFlg = False
                            Else
                                Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).ErrorFlg = False
                            End If
                            ' The disconnected timer is restarted from zero each time a connection
                            ' is torn down.
                            Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).DisconnectedTimer = Stopwatch.StartNew()
                            Configuration.NetworkStateChangedFlg = True
                            Return True
                        End If
                    End If
                ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso _GARVIDEXExtraIdx >= 0 AndAlso _GARVIDEXOffsetOfDUTIdx = -1 Then
                    ' The teardown here matches the table path, except that Altered is not reset
                    ' for extra adapters.
                    If Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).nwIsCreated Then
                        _Port.Close()
                        _Port.Dispose()
                        _Client.Close()
                        Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).nwIsCreated = False
                        Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).DeviceStatusFlg = False
                        Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).InitializedFlg = False
                        If Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).DisconnectFlg Then
                            Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).DisconnectFlg = False
                        Else
                            Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).ErrorFlg = False
                        End If
                        Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).DisconnectedTimer = Stopwatch.StartNew()
                        Configuration.NetworkStateChangedFlg = True
                        Return True
                    End If
                End If

            Catch ex As Exception
                ' Unlike Connect, every failure here sets ErrorFlg and writes a log entry (code
                ' -3002 for the table, -3003 for extra adapters), without checking the previous
                ' flag. The method then returns False.
                If _GARVIDEXIdx >= 0 AndAlso _GARVIDEXOffsetOfDUTIdx >= 0 Then
                    Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).ErrorMsg = "Error: Network Connection: Msg: " & TesterCommonFunctions.ExceptionToString(ex)
                    Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).ErrorFlg = True
                    TestForm.TestInfo.LogApplicationError.AddErrorEntry(MethodName, -3002, "Error: GARVIDEX Network: {0}", Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).ErrorMsg)
                ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso _GARVIDEXExtraIdx >= 0 AndAlso _GARVIDEXOffsetOfDUTIdx = -1 Then
                    Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).ErrorMsg = "Error: Network Connection: Msg: " & TesterCommonFunctions.ExceptionToString(ex)
                    Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).ErrorFlg = True
                    TestForm.TestInfo.LogApplicationError.AddErrorEntry(MethodName, -3003, "Error: GARVIDEX Network: {0}", Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).ErrorMsg)
                End If
            End Try
        End Function

        Public Function GetDisplayMsgCOMQueueCount() As Integer
            Return DisplayMsgCOMQueue.Count
        End Function
        Public Function GetMessageFromDisplayMsgCOMQueue() As Object
            ' Returns Nothing for an empty queue, where Queue.Dequeue would throw
            ' InvalidOperationException. Callers must therefore handle a Nothing result.
            If GetDisplayMsgCOMQueueCount() > 0 Then
                Return DisplayMsgCOMQueue.Dequeue()
            Else
                Return Nothing
            End If
        End Function
        Public Function GetDisplayAVTCMDMessageTrafficQueueCount() As Integer
            Return DisplayAVTCMDMessageTrafficQueue.Count
        End Function
        Public Function GetMessageFromDisplayAVTCMDMessageTrafficQueue() As Object
            ' Like the display queue above, this returns Nothing when the queue is empty.
            If GetDisplayAVTCMDMessageTrafficQueueCount() > 0 Then
                Return DisplayAVTCMDMessageTrafficQueue.Dequeue()
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Appends one data-byte column per byte to the caller's string through ByRef. With 8 this
        ''' adds ",D0,D1,...,D7", and GARVIDEX423 adds D0 to D63. Each call appends again, so the
        ''' constructor runs it once per header.
        ''' </summary>
        Public Sub AddDataToHeaderByGARVIDEXModelType(ByRef HeaderCOMLog As String)
            'add in protocol decode data depending on the GARVIDEX model type
            Dim max As Integer = 8  'Older GARVIDEX401 is 8
            ' Any model type other than GARVIDEX423 keeps the default of 8 columns.
            If Configuration.GARVIDEXModelType = GARVIDEXModelTypes.GARVIDEX423 Then max = 64
            ' The loop counts from 0 to max - 1, so the columns are numbered from D0.
            For idx As Integer = 0 To max - 1
                HeaderCOMLog &= ",D" & idx.ToString
            Next
        End Sub
#End Region
    End Class
End Class
