' Stand-in for the GARVIDEX CAN/LIN interface device (models GARVIDEX423, GARVIDEX843, GARVIDEX853)
' that SoldaBex (ClassGARVIDEX.ClassCOMHandler) drives over TCP. Each connection is one device.
' Usage: mono GARVIDEXDevice.exe [port=10001] [model=GARVIDEX423] [address=127.0.0.1, any loopback address]
' Host -> device: header 11 LL <LL bytes> | 12 HH LL <HHLL bytes> | B <B and 0F bytes>.
' Commands (5x, 7x, E1, F1 ...) get no answer, except reset F1 A5 -> 91 12 and CAN mode E1 99 -> 91 10.
' CAN frames are answered as an ECU on the response ID (0x7DF -> 0x7E8, 18DAxxyy -> 18DAyyxx, the program's example
' presets 100-103 -> 140-143 and 1A120000-03 -> 1B124000-03 (plain frames, data inverted), else ID + 8):
' ISO-TP request with service S -> positive response S+40 with the parameters echoed; first frame -> flow
' control; other data -> each byte inverted. LIN frames -> slave reply on the plain ID, data inverted.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Device
    Public Is423 As Boolean
    Private ReadOnly Gate As New Object

    Sub Main(args As String())
        Dim port = If(args.Length > 0, CInt(args(0)), 10001)
        Dim model = If(args.Length > 1, args(1).ToUpper, "GARVIDEX423")
        Is423 = model.EndsWith("423")
        Dim address = If(args.Length > 2, IPAddress.Parse(args(2)), IPAddress.Loopback)
        If Not IPAddress.IsLoopback(address) Then Throw New ArgumentException("The stand-in listens on loopback addresses only.")
        Dim server As New TcpListener(address, port)
        server.Start()
        Log(model & " listening on " & address.ToString & ":" & port)
        Dim no = 0
        Do
            no += 1
            Dim u As New Unit(server.AcceptTcpClient(), no)
            Dim t As New Thread(AddressOf u.Run) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

    Sub Log(text As String)
        SyncLock Gate
            Console.WriteLine(Now.ToString("HH:mm:ss.fff ") & text)
            Console.Out.Flush()
        End SyncLock
    End Sub

    Function Cat(ParamArray parts() As IEnumerable(Of Byte)) As Byte()
        Return parts.SelectMany(Function(p) p).ToArray
    End Function

    ' Pads a CAN payload with AA to 8 bytes, or to the next CAN FD length.
    Function Pad(d() As Byte) As Byte()
        Dim size = {8, 12, 16, 20, 24, 32, 48, 64}.First(Function(s) s >= d.Length)
        Return Cat(d, Enumerable.Repeat(CByte(&HAA), size - d.Length))
    End Function
End Module

' One device = one connection.
Class Unit
    Private ReadOnly Client As TcpClient, S As NetworkStream, No As Integer
    Private Head() As Byte          ' reply header: channel, (423) status, response ID
    Private Fd As Boolean           ' request came as CAN FD
    Private Rx As List(Of Byte), RxLen As Integer           ' multi-frame request being collected
    Private TxRest() As Byte, TxSeq As Integer, TxCap As Integer   ' multi-frame answer waiting for flow control

    Sub New(c As TcpClient, n As Integer)
        Client = c : Client.NoDelay = True : S = c.GetStream : No = n
    End Sub

    Sub Run()
        Device.Log("#" & No & " connected")
        Try
            Do
                Dim h = S.ReadByte()
                If h < 0 Then Exit Do
                Dim pre = Take(If(h = &H11, 1, If(h = &H12, 2, 0)))
                Dim body = If(pre Is Nothing, Nothing, Take(If(h = &H11, pre(0), If(h = &H12, pre(0) * 256 + pre(1), h And &HF))))
                If body Is Nothing Then Device.Log("#" & No & " RX " & Hex(Cat({CByte(h)}, If(pre, New Byte() {}))) & " (incomplete, dropped)") : Continue Do
                Device.Log("#" & No & " RX " & Hex(Cat({CByte(h)}, pre, body)))
                Handle(h, body)
            Loop
        Catch ex As Exception
            Device.Log("#" & No & " " & ex.Message)
        End Try
        Client.Close()
        Device.Log("#" & No & " disconnected")
    End Sub

    ' Reads n bytes; Nothing when a byte does not follow within 20 ms (resynchronises on the next header).
    Private Function Take(n As Integer) As Byte()
        Dim b(n - 1) As Byte
        For i = 0 To n - 1
            If Not Client.Client.Poll(20000, SelectMode.SelectRead) Then Return Nothing
            Dim v = S.ReadByte()
            If v < 0 Then Return Nothing
            b(i) = CByte(v)
        Next
        Return b
    End Function

    Private Sub Send(bytes() As Byte)
        S.Write(bytes, 0, bytes.Length)
        Device.Log("#" & No & " TX " & Hex(bytes))
    End Sub

    ' Frame on the reply channel/ID: [len] body, or 11 LL body when the body is longer than 15 bytes.
    Private Sub SendCan(data() As Byte)
        Dim body = Cat(Head, data)
        Send(Cat(If(body.Length <= 15, {CByte(body.Length)}, {CByte(&H11), CByte(body.Length)}), body))
    End Sub

    Private Sub Handle(h As Integer, body() As Byte)
        If h = &HF1 Then Send({&H91, &H12}) : Return                              ' reset
        If h = &HE1 AndAlso body(0) = &H99 Then Send({&H91, &H10}) : Return       ' CAN mode
        If h > &H12 OrElse body.Length < 3 Then Return                          ' other commands
        Dim ch = body(0)
        If Is423 AndAlso (ch = 5 OrElse ch = 7 OrElse ch >= 10 AndAlso ch <= 15) Then   ' LIN: ch master PID data
            Send(Cat({CByte(body.Length), ch, 0, CByte(body(2) And &H3F)}, body.Skip(3).Select(Function(b) Not b)))
            Return
        End If
        If If(Is423, ch > 3, (ch And &H7F) <> 0 AndAlso (ch And &H7F) <> 4) Then Return   ' periodic defines etc.
        Dim off = If(Is423, 2, 1), ext = If(Is423, body(1), ch) >= &H80, idLen = If(ext, 4, 2)
        Dim id As UInteger = 0
        For Each b In body.Skip(off).Take(idLen)
            id = id << 8 Or b
        Next
        Dim d = body.Skip(off + idLen).ToArray
        Dim fdReq = (h = &H11) OrElse Is423 AndAlso (body(1) And &H20) <> 0
        Dim respId = If(ext, If((id >> 16 Or 1UI) = &H18DBUI, &H18DA0000UI Or (id And &HFFUI) << 8 Or (id >> 8 And &HFFUI), (id + 8UI) And &H1FFFFFFFUI), If(id = &H7DFUI, &H7E8UI, (id + 8UI) And &H7FFUI))
        ' The program's example presets: plain frames on 100-103 / 1A120000-03, answered on 140-143 / 1B124000-03.
        Dim plain = If(ext, id >= &H1A120000UI AndAlso id <= &H1A120003UI, id >= &H100UI AndAlso id <= &H103UI)
        If plain Then respId = id + If(ext, &H1004000UI, &H40UI)
        Dim newHead = Cat(If(Is423, {ch, CByte(If(h = &H11, (body(1) And &H80) Or &H20, body(1) And &HB0))}, {ch}),
                          BitConverter.GetBytes(respId).Reverse.Skip(4 - idLen))
        If h = &H12 Then                                ' hardware ISO 15765: whole answer in one frame
            Head = newHead
            If d.Length > 0 Then SendCan(Answer(d))
            Return
        End If
        Select Case If(d.Length < 2 OrElse plain, 15, d(0) >> 4)
            Case 0      ' single frame (CAN FD: 00 LL)
                Dim n = CInt(d(0)), st = 1
                If n = 0 AndAlso d.Length > 1 Then n = d(1) : st = 2
                Head = newHead : Fd = fdReq
                If n > 0 AndAlso st + n <= d.Length Then Reply(Answer(d.Skip(st).Take(n).ToArray)) Else SendCan(Invert(d))
            Case 1      ' first frame: flow control (continue, no block limit, no gap), then collect
                Head = newHead : Fd = fdReq
                RxLen = (d(0) And &HF) << 8 Or d(1) : Rx = d.Skip(2).ToList
                SendCan(Pad({&H30, 0, 0}))
            Case 2      ' consecutive frame
                If Rx Is Nothing Then Return
                Rx.AddRange(d.Skip(1))
                If Rx.Count >= RxLen Then Reply(Answer(Rx.Take(RxLen).ToArray)) : Rx = Nothing
            Case 3      ' host's flow control for our multi-frame answer: 30 BS STmin
                If d(0) = &H30 AndAlso TxRest IsNot Nothing Then SendRest(d(1), If(d.Length > 2, d(2), 0))
            Case Else
                Head = newHead : SendCan(Invert(d))
        End Select
    End Sub

    ' Positive response: service ID + 40, parameters echoed.
    Private Function Answer(p() As Byte) As Byte()
        If p.Length = 0 Then Return p
        Return Cat({CByte((p(0) + &H40) And &HFF)}, p.Skip(1))
    End Function

    Private Function Invert(d() As Byte) As Byte()
        Return d.Select(Function(b) Not b).ToArray
    End Function

    ' ISO-TP answer: single frame, or first frame and the rest after the host's flow control.
    Private Sub Reply(p() As Byte)
        TxRest = Nothing
        If p.Length = 0 Then Return
        If p.Length <= 7 Then SendCan(Pad(Cat({CByte(p.Length)}, p))) : Return
        If Fd AndAlso p.Length <= 62 Then SendCan(Pad(Cat({CByte(0), CByte(p.Length)}, p))) : Return
        TxCap = If(Fd, 64, 8) : TxSeq = 1
        SendCan(Cat({CByte(&H10 Or (p.Length >> 8 And &HF)), CByte(p.Length And &HFF)}, p.Take(TxCap - 2)))
        TxRest = p.Skip(TxCap - 2).ToArray
    End Sub

    Private Sub SendRest(bs As Integer, st As Integer)
        Dim sent = 0
        Do While TxRest IsNot Nothing AndAlso (bs = 0 OrElse sent < bs)
            Dim part = TxRest.Take(TxCap - 1).ToArray
            TxRest = If(TxRest.Length > part.Length, TxRest.Skip(part.Length).ToArray, Nothing)
            SendCan(Pad(Cat({CByte(&H20 Or (TxSeq And &HF))}, part)))
            TxSeq += 1 : sent += 1
            If st > 0 AndAlso st < 128 Then Thread.Sleep(st)
        Loop
    End Sub

    Private Shared Function Hex(b() As Byte) As String
        Return BitConverter.ToString(b).Replace("-", " ")
    End Function
End Class
