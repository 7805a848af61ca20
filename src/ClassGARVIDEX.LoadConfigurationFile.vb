Imports System
Imports System.IO
Imports System.Math
Imports System.Runtime.InteropServices

Partial Public Class ClassGARVIDEX

#Region "Functions"

#Region "Reload/Refresh Configuration"

    ''' <summary>
    ''' Reads GARVIDEXConfiguration.ini from the application folder and applies each key=value line to
    ''' Configuration. The result reports how far loading got and any exception text.
    ''' </summary>
    Private Function LoadGARVIDEXConfig() As ClassFileHandlerForLogs.FileOpenStatusStruct
        ' Unknown remains the result only if something throws before the file existence check
        ' finishes.
        LoadGARVIDEXConfig.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.Unknown
        ' _Error is filled only in the Catch, so it stays empty both for Success and for
        ' DoesNotExist. A caller can therefore take a non-empty _Error as proof that an exception
        ' ended the load. Status then tells at which stage that happened: opening the file or
        ' reading the lines.
        LoadGARVIDEXConfig._Error = ""

        ' Both handles start as Nothing so the cleanup at the end closes only what was actually
        ' opened.
        Dim _ConfigReader As System.IO.TextReader = Nothing
        ' Declared as the base Stream type and assigned a FileStream only on the path where the
        ' file exists. The reader wraps this same stream, and the cleanup after End Try closes the
        ' reader first and then the stream.
        Dim _ConfigStream As System.IO.Stream = Nothing

        ' Holds the raw text of the current line exactly as ReadLine returns it, before any
        ' trimming. It is Nothing once ReadLine has passed the end of the file, and the line
        ' filter relies on that to skip the iteration instead of failing.
        Dim sLine As String
        ' Split is reached only for lines that contain "=", so this array always has at least two
        ' items, and index 1 can be read without a length check. For example, "NoOfDebugAVTs="
        ' gives {"NoOfDebugAVTs", ""}, so the value is the empty string rather than missing.
        Dim sLineItem() As String

        ' -1 means "apply to every DUT". Per-unit keys read before any [DUTIdx] line are copied to
        ' all DUTs.
        Dim DUTIdx As Integer = -1
        ' GARVIDEXIdx stays -1 until an [GARVIDEXOffsetOfDUTIdx] line is read, so per-unit keys are expected
        ' only after one.
        Dim GARVIDEXIdx As Integer = -1

        ' Header-line counter. It rises by one for each counted key, drops to -1 once the table is
        ' sized, and then counts up again from there. If the file ends right after the seventh
        ' header line, no further "=" line arrives to trigger the check, so the table is not sized
        ' during this call.
        Dim X1 As Integer = 0
        ' Compared with X1 but never assigned. It matches the seven branches below that end with
        ' X1 += 1: GARVIDEXModel, NoOfDebugAVTs, NoOfAVTsPerDUT, NoOfCANPortsPerGARVIDEX,
        ' NoOfAVTLINPortsPerGARVIDEX, IpAddresses and IPPort. Adding or removing an increment in
        ' any of those branches moves the point at which the sizing step runs.
        Dim maxX1 = 7   'GARVIDEXModel, NoOfDebugAVTs, NoOfAVTsPerDUT, NoOfCANPortsPerGARVIDEX, NoOfLINPortsPerGARVIDEX, IpAddresses, IpPort

        ' Set once any GARVIDEXModel line is read. It stays set for the rest of the file, including
        ' when the model name was not recognised.
        Dim MultiValueReplacementInd As Boolean = False

        'v4.0.0 changed from Configuration to GARVIDEXConfiguration (also hardcoded name in LoadSaveConfigFile (frmMain.vb)
        Dim ConfigFilename As String = "GARVIDEXConfiguration.ini"
        ' FileName reports only the bare name. The full path that is checked and opened is built
        ' separately, twice, as Application.StartupPath & "\" & ConfigFilename, so a change of
        ' folder has to be made in both places.
        LoadGARVIDEXConfig.FileName = ConfigFilename

        ' The Try covers the existence check, the open and the whole read loop. Nothing inside it
        ' returns early, so every path, including a caught exception, falls through to the cleanup
        ' after End Try.
        Try
            ' A missing file is reported as DoesNotExist without throwing, and Configuration is
            ' left untouched.
            If Not System.IO.File.Exists(Application.StartupPath & "\" & ConfigFilename) _
            Then
                ' On this path no stream or reader is created, so both handles stay Nothing and
                ' the cleanup closes nothing. _Error stays empty too, because no exception is
                ' involved.
                LoadGARVIDEXConfig.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.DoesNotExist
            Else
                ' The status is moved forward before each risky step, so an exception reports the
                ' last stage reached. If opening the file throws, the caller sees
                ' LockedByOtherProcess.
                LoadGARVIDEXConfig.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.LockedByOtherProcess
                ' Opened read-only, so another process holding the file open for reading does not
                ' block the load.
                _ConfigStream = New FileStream(Application.StartupPath & "\" & ConfigFilename, FileMode.Open, FileAccess.Read)
                ' StreamReader(Stream) reads UTF-8 by default and switches encoding when the file
                ' begins with a byte-order mark. If either constructor throws, Status still reads
                ' LockedByOtherProcess, whatever the actual cause of the failure was.
                _ConfigReader = New StreamReader(_ConfigStream)

                ' From here until the loop finishes, any exception leaves UnhandledErrorDuringRead
                ' as the result. Settings applied before the failing line stay applied.
                LoadGARVIDEXConfig.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.UnhandledErrorDuringRead
                ' The end test sits at the bottom, so the body always runs once before Peek is
                ' checked. Peek returns -1 once no characters remain and consumes nothing, so the
                ' next ReadLine still receives the whole following line.
                Do
                    ' ReadLine returns Nothing at the end of the file, so an empty file runs the
                    ' body once and the line is skipped.
                    sLine = _ConfigReader.ReadLine
                    ' Comparing with = Nothing treats an empty line like a missing one, so blank
                    ' lines are skipped before Substring(0, 1) could fail on them. Lines without
                    ' "=" and lines starting with ";" are ignored. A line with leading spaces
                    ' before ";" is not treated as a comment.
                    If (Not sLine = Nothing) AndAlso (sLine.Contains("=")) AndAlso (Not sLine.Substring(0, 1) = ";") Then
                        ' Split breaks the line at every "=", and only items 0 and 1 are used
                        ' afterwards. Any text after a second "=" in a value is dropped, so
                        ' "Key=A=B" gives the value "A".
                        sLineItem = sLine.Split("=")
                        ' Every item is trimmed, including any beyond index 1 that come from extra
                        ' "=" signs, even though only the first two are read afterwards. Trimming
                        ' happens before any comparison, so "  IPPort  =  10002 " is read as the
                        ' key IPPort with the value 10002.
                        For i1 As Integer = 0 To sLineItem.Length - 1 Step 1
                            ' Both the key and the value are trimmed, so spaces around "=" do not
                            ' matter. Key matching is case-insensitive because every comparison
                            ' below uppercases both sides.
                            sLineItem(i1) = sLineItem(i1).Trim
                        Next

                        ' The per-unit array is sized only after seven counted header lines
                        ' (GARVIDEXModel, NoOfDebugAVTs, NoOfAVTsPerDUT, NoOfCANPortsPerGARVIDEX,
                        ' NoOfAVTLINPortsPerGARVIDEX, IpAddresses, IPPort) have been read. The check
                        ' runs on the next line containing "=", before that line is handled.
                        ' Per-unit keys therefore have to come after all seven header keys,
                        ' because they index Configuration.GARVIDEX. Each of those keys adds one every
                        ' time it appears, so a repeated key also counts toward the seven.
                        If X1 > 0 AndAlso X1 >= maxX1 Then
                            ' Resetting to -1 keeps the array from being resized and
                            ' re-initialized again on later lines. It would take eight more
                            ' counted header lines to reach seven again.
                            X1 = -1
                            ' Sizes the table to NoOfDUTs by NoOfAVTsPerDut using the values read
                            ' so far. For example, 4 DUTs and 2 units per DUT give indices (0..3,
                            ' 0..1).
                            ReDim Preserve Configuration.GARVIDEX(TestInfo.NoOfDUTs - 1, Configuration.NoOfAVTsPerDut - 1)
                            ' Uses TestInfo.NoOfDUTs as it stands when the table is sized; this
                            ' code reads that count but never assigns it. Each DUT index from 0 to
                            ' NoOfDUTs-1 goes to the two initializers, settings first and
                            ' parameters second. With 3 DUTs the calls run for indices 0, 1 and 2,
                            ' and both steps finish for one DUT before the next one starts.
                            For X2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                ' Every DUT row gets its settings and parameters initialized
                                ' before any per-unit key is applied, so values from the file
                                ' override those initial values.
                                Configuration.GARVIDEXInitializeSettingsForDUT(X2)
                                Configuration.GARVIDEXInitializeParametersForDUT(X2)
                            Next
                        End If

                        ' Exact-match keys are compared in full; the indexed port keys further
                        ' down are matched by prefix instead.
                        If sLineItem(0).ToUpper = UCase("GARVIDEXModel") _
                        Then
                            ' Model names are compared with the enum names, so the value must
                            ' spell GARVIDEX843, GARVIDEX853 or GARVIDEX423, in any case. An unrecognised model
                            ' leaves the type and maximums unchanged, but it still sets the flag
                            ' below and still counts as a header line.
                            If sLineItem(1).ToUpper = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX843.ToString _
                            Then
                                ' The comparison works because the enum names contain only
                                ' uppercase letters and digits, so ToString already matches the
                                ' uppercased file value. For example, "garvidex843" becomes
                                ' "GARVIDEX843" and selects this branch.
                                Configuration.GARVIDEXModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX843
                                ' Per-model port maximums: GARVIDEX843 allows 2 CAN and 1 LIN, GARVIDEX853 2
                                ' CAN and 2 LIN, GARVIDEX423 4 CAN and 8 LIN.
                                Configuration.MaxNoOfCANPortsPerGARVIDEX = 2
                                ' With GARVIDEX843, a single LIN port is the most that later
                                ' NoOfAVTLINPortsPerGARVIDEX lines can keep, because
                                ' MultiValueReplacementInd is set at the end of this branch.
                                Configuration.MaxNoOfLINPortsPerGARVIDEX = 1
                            ElseIf sLineItem(1).ToUpper = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX853.ToString _
                            Then
                                Configuration.GARVIDEXModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX853
                                Configuration.MaxNoOfCANPortsPerGARVIDEX = 2
                                Configuration.MaxNoOfLINPortsPerGARVIDEX = 2
                            ElseIf sLineItem(1).ToUpper = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423.ToString _
                            Then
                                Configuration.GARVIDEXModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423
                                Configuration.MaxNoOfCANPortsPerGARVIDEX = 4
                                ' These GARVIDEX423 maximums equal the general caps of 4 CAN and 8
                                ' LIN that apply before any model line. For this model, the
                                ' clamping therefore gives the same port counts whether the model
                                ' line comes before or after the port-count lines.
                                Configuration.MaxNoOfLINPortsPerGARVIDEX = 8
                            End If

                            ' Port counts read before the model line are clamped here. For
                            ' example, NoOfCANPortsPerGARVIDEX=4 followed by GARVIDEXModel=GARVIDEX853 leaves 2
                            ' CAN ports.
                            If Configuration.NoOfCANPortsPerGARVIDEX > Configuration.MaxNoOfCANPortsPerGARVIDEX _
                            Then
                                ' The clamp only lowers a count, and a smaller count is left as it
                                ' is. For example, NoOfCANPortsPerGARVIDEX=1 followed by
                                ' GARVIDEXModel=GARVIDEX423 keeps 1 CAN port.
                                Configuration.NoOfCANPortsPerGARVIDEX = Configuration.MaxNoOfCANPortsPerGARVIDEX
                            End If
                            If Configuration.NoOfLINPortsPerGARVIDEX > Configuration.MaxNoOfLINPortsPerGARVIDEX _
                            Then
                                ' Same clamp for LIN. For example, NoOfAVTLINPortsPerGARVIDEX=8
                                ' followed by GARVIDEXModel=GARVIDEX843 leaves 1 LIN port.
                                Configuration.NoOfLINPortsPerGARVIDEX = Configuration.MaxNoOfLINPortsPerGARVIDEX
                            End If


                            ' Once a model line has been read, later port-count lines are clamped
                            ' to that model's maximums instead of the general limits of 4 CAN and
                            ' 8 LIN.
                            MultiValueReplacementInd = True
                            X1 += 1
                        ElseIf sLineItem(0).ToUpper = UCase("NoOfDebugAVTs") _
                        Then
                            ' Stored as Val32 returns it, with no lower or upper bound, unlike the
                            ' unit and port counts. It takes no part in sizing the table.
                            Configuration.NoOfDebugAVTs = Val32(sLineItem(1))
                            X1 += 1
                        ElseIf sLineItem(0).ToUpper = UCase("NoOfAVTsPerDUT") _
                        Then
                            ' This count becomes the second dimension of the table and the upper
                            ' limit for [GARVIDEXOffsetOfDUTIdx]. For example, 3 gives unit
                            ' columns 0 to 2, so a later offset line with 4 is clamped to 2.
                            Configuration.NoOfAVTsPerDut = Val32(sLineItem(1))
                            ' A unit count of zero or less becomes 1, so the array sized from it
                            ' always has at least one column.
                            If Configuration.NoOfAVTsPerDut <= 0 _
                            Then
                                Configuration.NoOfAVTsPerDut = 1
                            End If
                            X1 += 1
                        ElseIf sLineItem(0).ToUpper = UCase("NoOfCANPortsPerGARVIDEX") _
                        Then
                            ' The checks run in a fixed order: the lower bound first, then the
                            ' model maximum if a model line has been read, and the general cap
                            ' only when no model line has been read. Without a model line, 0
                            ' becomes 1 and 9 becomes 4. After GARVIDEXModel=GARVIDEX853, 9
                            ' becomes 2.
                            Configuration.NoOfCANPortsPerGARVIDEX = Val32(sLineItem(1))
                            ' Zero, negative or unparsable counts become 1 port.
                            If Configuration.NoOfCANPortsPerGARVIDEX <= 0 _
                            Then
                                Configuration.NoOfCANPortsPerGARVIDEX = 1
                            ElseIf MultiValueReplacementInd = True _
                            AndAlso Configuration.NoOfCANPortsPerGARVIDEX > Configuration.MaxNoOfCANPortsPerGARVIDEX _
                            Then
                                ' After a model line, the model's maximum applies. For example,
                                ' with GARVIDEX843 a value of 3 becomes 2.
                                Configuration.NoOfCANPortsPerGARVIDEX = Configuration.MaxNoOfCANPortsPerGARVIDEX
                            ElseIf Configuration.NoOfCANPortsPerGARVIDEX > 4 _
                            Then
                                ' Without a model line, the general cap is 4. For example, 6
                                ' becomes 4.
                                Configuration.NoOfCANPortsPerGARVIDEX = 4
                            End If
                            X1 += 1
                        ElseIf sLineItem(0).ToUpper = UCase("NoOfAVTLINPortsPerGARVIDEX") _
                        Then
                            ' The file key is NoOfAVTLINPortsPerGARVIDEX, while the value is
                            ' stored in NoOfLINPortsPerGARVIDEX. A line spelled
                            ' NoOfLINPortsPerGARVIDEX matches no branch, so it is ignored and does
                            ' not count as a header line. The same three-step order as for CAN
                            ' ports applies here: without a model line, 0 becomes 1 and 12 becomes
                            ' 8.
                            Configuration.NoOfLINPortsPerGARVIDEX = Val32(sLineItem(1))
                            ' Zero or less becomes 1 LIN port.
                            If Configuration.NoOfLINPortsPerGARVIDEX <= 0 _
                            Then
                                Configuration.NoOfLINPortsPerGARVIDEX = 1
                            ElseIf MultiValueReplacementInd = True _
                            AndAlso Configuration.NoOfLINPortsPerGARVIDEX > Configuration.MaxNoOfLINPortsPerGARVIDEX _
                            Then
                                ' After a model line, the model's LIN maximum applies. For
                                ' example, with GARVIDEX853 a value of 5 becomes 2.
                                Configuration.NoOfLINPortsPerGARVIDEX = Configuration.MaxNoOfLINPortsPerGARVIDEX
                            ElseIf Configuration.NoOfLINPortsPerGARVIDEX > 8 _
                            Then
                                ' Without a model line, the general LIN cap is 8.
                                Configuration.NoOfLINPortsPerGARVIDEX = 8
                            End If
                            X1 += 1
                        ElseIf sLineItem(0).ToUpper = UCase("IpAddresses") _
                        Then
                            'v5.0.1.0 check IP address validity
                            Dim InValid As Boolean = False
                            ' The value is examined only if splitting at "." gives exactly four
                            ' parts. A value with fewer or more dots, such as a host name, skips
                            ' the whole block, so neither stored copy of the address changes.
                            Dim IPSplit() As String = sLineItem(1).Split(CChar("."))
                            If IPSplit.Length = 4 _
                            Then
                                For i As Integer = 0 To IPSplit.Length - 1 Step 1
                                    ' A part fails if IsNumeric rejects it or if its Val lies
                                    ' outside 0 to 255. For example, the empty part between two
                                    ' adjacent dots fails IsNumeric, and "256" fails the range
                                    ' test. One failing part is enough to reject the whole value.
                                    If Not IsNumeric(IPSplit(i)) _
                                   OrElse Val(IPSplit(i)) < 0 _
                                   OrElse Val(IPSplit(i)) > 255 _
                                   Then
                                        InValid = True
                                        Exit For
                                    End If
                                Next

                                'v5.0.1.0 do not overwrite existing IP, could be a configuration.ini file until the config is saved!
                                If Not InValid _
                                Then
                                    ' With multiple instances, only the saved copy is updated and
                                    ' the address in use is left as it is.
                                    If Not TestInfo.AppFlags.MultipleInstance _
                                    Then
                                        ' Outside multiple-instance mode, the address in use and
                                        ' the saved address receive the same text, exactly as
                                        ' written after trimming.
                                        Configuration.IpAddresses = sLineItem(1)
                                        Configuration.IpAddressesSaved = sLineItem(1)
                                    Else
                                        Configuration.IpAddressesSaved = sLineItem(1)
                                    End If
                                End If
                            End If
                            ' The line counts toward the seven header keys even when the address
                            ' is rejected.
                            X1 += 1
                        ElseIf sLineItem(0).ToUpper = UCase("IPPort") _
                        Then
                            ' The port is read into a local variable first, so a rejected value
                            ' never reaches Configuration.IPPort.
                            Dim port As Integer = Val32(sLineItem(1))

                            ' Only ports 10001 to 10004 are accepted. Any other value keeps the
                            ' current port, but the line still counts as a header line.
                            If (port = 10001) OrElse (port = 10002) OrElse (port = 10003) OrElse (port = 10004) Then
                                Configuration.IPPort = port
                            End If

                            X1 += 1

                        ElseIf sLineItem(0).ToUpper = UCase("InitializeRcvMsgTime") _
                        Then
                            ' Only the negative case is corrected. For example, -20 becomes 0, 0
                            ' stays 0, and 500 is stored as read.
                            Configuration.InitializeRcvMsgTime = Val32(sLineItem(1))
                            ' Negative times become 0; positive values are stored unchanged.
                            If Configuration.InitializeRcvMsgTime < 0 _
                            Then
                                Configuration.InitializeRcvMsgTime = 0
                            End If


                        ElseIf sLineItem(0).ToUpper = UCase("CommandsInBetweenTime") _
                        Then
                            ' Same lower bound as InitializeRcvMsgTime. For example, -5 becomes 0
                            ' and 150 is stored unchanged.
                            Configuration.CommandsInBetweenTime = Val32(sLineItem(1))
                            If Configuration.CommandsInBetweenTime < 0 _
                            Then
                                Configuration.CommandsInBetweenTime = 0
                            End If


                        ElseIf sLineItem(0).ToUpper = UCase("DisablePeriodicsBeforeSendFlg") _
                        Then
                            ' Only "TRUE", in any case, sets the flag. Values such as "1", "yes"
                            ' or an empty value clear it, so every line with this key overwrites
                            ' the previous setting one way or the other.
                            If sLineItem(1).ToUpper = UCase("True") _
                            Then
                                Configuration.DisablePeriodicsBeforeSendFlg = True
                            Else
                                Configuration.DisablePeriodicsBeforeSendFlg = False
                            End If

                        ElseIf sLineItem(0).ToUpper = UCase("Configuration.DisableMultiframePacketDetection") _
                        Then
                            ' The key compared here is the whole text
                            ' "Configuration.DisableMultiframePacketDetection", so the file line
                            ' has to begin with that prefix and the dot. A line with only
                            ' "DisableMultiframePacketDetection=" matches no branch and leaves the
                            ' setting as it was.
                            If sLineItem(1).ToUpper = UCase("True") _
                            Then
                                Configuration.DisableMultiframePacketDetection = True
                            Else
                                Configuration.DisableMultiframePacketDetection = False
                            End If

                        ElseIf sLineItem(0).ToUpper = UCase("DTCsAvailable") _
                        Then
                            ' Only "TRUE", in any case, sets DTCsAvailable. Every other value,
                            ' including "1", clears it.
                            If sLineItem(1).ToUpper = UCase("True") _
                            Then
                                Configuration.DTCsAvailable = True
                            Else
                                Configuration.DTCsAvailable = False
                            End If

                        ElseIf sLineItem(0).ToUpper = UCase("BlackBoxAvailable") _
                        Then
                            ' Same rule as DTCsAvailable: any value other than "TRUE", in any
                            ' case, clears BlackBoxAvailable.
                            If sLineItem(1).ToUpper = UCase("True") _
                            Then
                                Configuration.BlackBoxAvailable = True
                            Else
                                Configuration.BlackBoxAvailable = False
                            End If

                        ElseIf sLineItem(0).ToUpper = UCase("ConnectOnPowerup") _
                        Then
                            ' This flag and the other two marked the same way default to True:
                            ' only "FALSE" in any case turns them off. The remaining flags default
                            ' to False and only "TRUE" turns them on.
                            If sLineItem(1).ToUpper = "FALSE" _
                            Then
                                ' Because the test is for "FALSE", values such as "0", "no" or an
                                ' empty value all leave ConnectOnPowerup set to True.
                                Configuration.ConnectOnPowerup = False
                            Else
                                Configuration.ConnectOnPowerup = True
                            End If

                        ElseIf sLineItem(0).ToUpper = UCase("ConnectOnPowerupTime") _
                        Then
                            ' This time is stored as read, without a lower bound, unlike the other
                            ' connection times.
                            Configuration.ConnectOnPowerupTime = Val32(sLineItem(1))

                        ElseIf sLineItem(0).ToUpper = UCase("DisconnectedTime") _
                        Then
                            ' Only negative values are corrected. For example, -1 becomes 0, while
                            ' 0 and positive values are stored as read.
                            Configuration.DisconnectedTime = Val32(sLineItem(1))
                            If Configuration.DisconnectedTime < 0 _
                            Then
                                Configuration.DisconnectedTime = 0
                            End If

                        ElseIf sLineItem(0).ToUpper = UCase("ConnectBetweenAttemptTime") _
                        Then
                            ' Same lower bound as DisconnectedTime. For example, -250 becomes 0
                            ' and 1000 is kept.
                            Configuration.ConnectBetweenAttemptTime = Val32(sLineItem(1))
                            If Configuration.ConnectBetweenAttemptTime < 0 _
                            Then
                                Configuration.ConnectBetweenAttemptTime = 0
                            End If

                        ElseIf sLineItem(0).ToUpper = UCase("ConnectOnLostConnectionAutomatic") _
                        Then
                            ' Only "TRUE" in any case enables automatic reconnection; any other
                            ' text disables it.
                            If sLineItem(1).ToUpper = "TRUE" _
                            Then
                                Configuration.ConnectOnLostConnectionAutomatic = True
                            Else
                                Configuration.ConnectOnLostConnectionAutomatic = False
                            End If

                        ElseIf sLineItem(0).ToUpper = UCase("CTLUpdateTime") _
                        Then
                            ' The fallback covers zero as well as negative values, unlike the
                            ' connection times above, which correct only negatives. For example, 0
                            ' and -3 both become 0.5, while 2 is kept as assigned.
                            Configuration.CTLUpdateTime = Val32(sLineItem(1))
                            ' Zero, negative or unparsable values fall back to 0.5.
                            If Configuration.CTLUpdateTime <= 0 _
                            Then
                                Configuration.CTLUpdateTime = 0.5
                            End If

                        ElseIf sLineItem(0).ToUpper = UCase("Write_AVTCMDMessages") _
                        Then
                            ' The key is matched with its underscore, as Write_AVTCMDMessages. A
                            ' line written as WriteAVTCMDMessages matches no branch and leaves the
                            ' setting unchanged.
                            If sLineItem(1).ToUpper = "FALSE" _
                            Then
                                Configuration.Write_AVTCMDMessages = False
                            Else
                                Configuration.Write_AVTCMDMessages = True
                            End If

                        ElseIf sLineItem(0).ToUpper = UCase("AllDUTInfoTheSameForAVTs") _
                        Then
                            ' Defaults to True; only "FALSE" in any case clears it.
                            If sLineItem(1).ToUpper = "FALSE" _
                            Then
                                Configuration.AllDUTInfoTheSameForAVTs = False
                            Else
                                Configuration.AllDUTInfoTheSameForAVTs = True
                            End If

                        ElseIf sLineItem(0).ToUpper = UCase("GARVIDEX423BufferXmitBufferObjectCAN0") _
                        Then
                            ' Allowed range is 0..15. Outside it, CAN0 and CAN1 fall back to 2 and
                            ' CAN2 and CAN3 fall back to 0.
                            Configuration.GARVIDEX423BufferXmitBufferObjectCAN0 = Val(sLineItem(1))
                            ' The range test reads the stored field back through Val. For example,
                            ' 15 is kept, while 16 or -1 makes CAN0 fall back to 2.
                            If (Val(Configuration.GARVIDEX423BufferXmitBufferObjectCAN0) < 0) _
                            OrElse (Val(Configuration.GARVIDEX423BufferXmitBufferObjectCAN0) > 15) _
                            Then
                                Configuration.GARVIDEX423BufferXmitBufferObjectCAN0 = 2  'mval 6
                            End If

                        ElseIf sLineItem(0).ToUpper = UCase("GARVIDEX423BufferXmitBufferObjectCAN1") _
                        Then
                            ' Same test for CAN1. For example, 20 falls back to 2 and 0 is kept.
                            Configuration.GARVIDEX423BufferXmitBufferObjectCAN1 = Val(sLineItem(1))
                            If (Val(Configuration.GARVIDEX423BufferXmitBufferObjectCAN1) < 0) _
                            OrElse (Val(Configuration.GARVIDEX423BufferXmitBufferObjectCAN1) > 15) _
                            Then
                                Configuration.GARVIDEX423BufferXmitBufferObjectCAN1 = 2  'mval 6
                            End If

                        ElseIf sLineItem(0).ToUpper = UCase("GARVIDEX423BufferXmitBufferObjectCAN2") _
                        Then
                            ' For example, 16 falls back to 0 here, while 7 is kept.
                            Configuration.GARVIDEX423BufferXmitBufferObjectCAN2 = Val(sLineItem(1))
                            If (Val(Configuration.GARVIDEX423BufferXmitBufferObjectCAN2) < 0) _
                            OrElse (Val(Configuration.GARVIDEX423BufferXmitBufferObjectCAN2) > 15) _
                            Then
                                ' Unlike CAN0 and CAN1, out-of-range values here fall back to 0.
                                Configuration.GARVIDEX423BufferXmitBufferObjectCAN2 = 0  'mval 8.2
                            End If

                        ElseIf sLineItem(0).ToUpper = UCase("GARVIDEX423BufferXmitBufferObjectCAN3") _
                        Then
                            ' Same rule as CAN2: values outside 0 to 15 fall back to 0, so -2
                            ' becomes 0.
                            Configuration.GARVIDEX423BufferXmitBufferObjectCAN3 = Val(sLineItem(1))
                            If (Val(Configuration.GARVIDEX423BufferXmitBufferObjectCAN3) < 0) _
                            OrElse (Val(Configuration.GARVIDEX423BufferXmitBufferObjectCAN3) > 15) _
                            Then
                                Configuration.GARVIDEX423BufferXmitBufferObjectCAN3 = 0  'mval 8.2
                            End If


                        ElseIf sLineItem(0).ToUpper = UCase("Configuration.ISO15765CAN0.Type") _
                        Then
                            ' Only the enum name GARVIDEX, in any case, selects that mode. Every
                            ' other value, including an empty one, gives None. As with the
                            ' multiframe key, the file key has to include the leading
                            ' "Configuration." text.
                            If sLineItem(1).ToUpper = ConfigurationStruct.ISO15765CANStruct.Mode15765Types.GARVIDEX.ToString _
                            Then
                                Configuration.ISO15765CAN0.Type = ConfigurationStruct.ISO15765CANStruct.Mode15765Types.GARVIDEX
                            Else
                                Configuration.ISO15765CAN0.Type = ConfigurationStruct.ISO15765CANStruct.Mode15765Types.None
                            End If

                        ElseIf sLineItem(0).ToUpper = UCase("Configuration.ISO15765CAN0.FlowControl.XmitPacket") _
                        Then
                            ' Stored as written after trimming; this value does not go through
                            ' GetGARVIDEX_CommandContent.
                            Configuration.ISO15765CAN0.FlowControl.XmitPacket = sLineItem(1)

                        ElseIf sLineItem(0).ToUpper = UCase("Configuration.ISO15765CAN1.Type") _
                        Then
                            ' CAN1 follows the CAN0 rule: only "GARVIDEX", in any case, selects
                            ' that mode, and anything else gives None.
                            If sLineItem(1).ToUpper = ConfigurationStruct.ISO15765CANStruct.Mode15765Types.GARVIDEX.ToString _
                            Then
                                Configuration.ISO15765CAN1.Type = ConfigurationStruct.ISO15765CANStruct.Mode15765Types.GARVIDEX
                            Else
                                Configuration.ISO15765CAN1.Type = ConfigurationStruct.ISO15765CANStruct.Mode15765Types.None
                            End If

                        ElseIf sLineItem(0).ToUpper = UCase("Configuration.ISO15765CAN1.FlowControl.XmitPacket") _
                        Then
                            Configuration.ISO15765CAN1.FlowControl.XmitPacket = sLineItem(1)

                        ElseIf sLineItem(0).ToUpper = UCase("Configuration.ISO15765CAN2.Type") _
                        Then
                            If sLineItem(1).ToUpper = ConfigurationStruct.ISO15765CANStruct.Mode15765Types.GARVIDEX.ToString _
                            Then
                                Configuration.ISO15765CAN2.Type = ConfigurationStruct.ISO15765CANStruct.Mode15765Types.GARVIDEX
                            Else
                                Configuration.ISO15765CAN2.Type = ConfigurationStruct.ISO15765CANStruct.Mode15765Types.None
                            End If

                        ElseIf sLineItem(0).ToUpper = UCase("Configuration.ISO15765CAN2.FlowControl.XmitPacket") _
                        Then
                            Configuration.ISO15765CAN2.FlowControl.XmitPacket = sLineItem(1)

                        ElseIf sLineItem(0).ToUpper = UCase("Configuration.ISO15765CAN3.Type") _
                        Then
                            If sLineItem(1).ToUpper = ConfigurationStruct.ISO15765CANStruct.Mode15765Types.GARVIDEX.ToString _
                            Then
                                Configuration.ISO15765CAN3.Type = ConfigurationStruct.ISO15765CANStruct.Mode15765Types.GARVIDEX
                            Else
                                Configuration.ISO15765CAN3.Type = ConfigurationStruct.ISO15765CANStruct.Mode15765Types.None
                            End If

                        ElseIf sLineItem(0).ToUpper = UCase("Configuration.ISO15765CAN3.FlowControl.XmitPacket") _
                        Then
                            Configuration.ISO15765CAN3.FlowControl.XmitPacket = sLineItem(1)


                        ElseIf sLineItem(0).ToUpper = UCase("[DUTIdx]") _
                        Then
                            ' The DUT and unit selection carry over to all following lines until
                            ' changed, which makes the order of lines in the file significant.
                            DUTIdx = Val32(sLineItem(1))
                            ' Only -1 is kept as the "all DUTs" marker; anything lower becomes 0.
                            ' With 4 DUTs, -5 becomes 0, 7 becomes 3, and -1 stays -1.
                            If DUTIdx < -1 _
                            Then
                                DUTIdx = 0
                            ElseIf DUTIdx > TestInfo.NoOfDUTs - 1 _
                            Then
                                ' With a single DUT, any value above 0 becomes 0 here. A value of
                                ' -1 still selects the all-DUT branches, which then run only for
                                ' DUT 0.
                                DUTIdx = TestInfo.NoOfDUTs - 1
                            End If

                        ElseIf sLineItem(0).ToUpper = UCase("[GARVIDEXOffsetOfDUTIdx]") _
                        Then
                            ' Clamped to 0..NoOfAVTsPerDut-1. With 2 units per DUT, 5 becomes 1
                            ' and -3 becomes 0. No "all units" value exists, so each unit needs
                            ' its own section.
                            GARVIDEXIdx = Val32(sLineItem(1))
                            If GARVIDEXIdx < 0 Then
                                GARVIDEXIdx = 0
                            ElseIf GARVIDEXIdx > (Configuration.NoOfAVTsPerDut - 1) Then
                                ' The clamp uses NoOfAVTsPerDut as it stands when this line is
                                ' read, so the NoOfAVTsPerDUT line has to come earlier for the
                                ' intended upper limit to apply.
                                GARVIDEXIdx = Configuration.NoOfAVTsPerDut - 1
                            End If

                        ElseIf sLineItem(0).ToUpper = UCase("GARVIDEXMasterTimer") _
                        Then
                            ' This pattern repeats for every per-unit key. With DUTIdx -1 the same
                            ' value is written into row GARVIDEXIdx of every DUT; otherwise only the
                            ' selected DUT and unit are written.
                            If DUTIdx = -1 _
                            Then
                                For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                    ' GARVIDEXIdx has to be 0 or more by this point. While it
                                    ' still holds -1, indexing the table throws, and the Catch
                                    ' ends the load with UnhandledErrorDuringRead, keeping every
                                    ' setting applied before this line. In the all-DUT case,
                                    ' GetGARVIDEX_CommandContent receives the same text once per
                                    ' DUT, each time with that DUT's MasterTimer field.
                                    GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(i2, GARVIDEXIdx).MasterTimer)
                                Next
                            Else
                                ' In the single-DUT branch, only the entry at DUTIdx, GARVIDEXIdx
                                ' is passed to GetGARVIDEX_CommandContent. Every other DUT keeps
                                ' its current timer value.
                                GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).MasterTimer)
                            End If

                        ElseIf sLineItem(0).ToUpper = UCase("GARVIDEXMasterTimeBase") _
                        Then
                            If DUTIdx = -1 _
                            Then
                                For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                    ' Stored via Val, so a non-numeric value stores whatever Val
                                    ' returns for it.
                                    Configuration.GARVIDEX(i2, GARVIDEXIdx).MasterTime = Val(sLineItem(1))
                                Next
                            Else
                                ' Val reads leading digits and stops at the first character it
                                ' cannot use. For example, "10ms" gives 10 and "abc" gives 0.
                                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).MasterTime = Val(sLineItem(1))
                            End If


                        ElseIf sLineItem(0).ToUpper = UCase("Relay.CommandOff.CommandString") _
                        Then
                            If DUTIdx = -1 _
                            Then
                                For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                    ' The relay off command is stored as raw trimmed text and does
                                    ' not go through GetGARVIDEX_CommandContent, so it is kept
                                    ' exactly as written.
                                    Configuration.GARVIDEX(i2, GARVIDEXIdx).Relay.CommandOff.CommandString = sLineItem(1)
                                Next
                            Else
                                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).Relay.CommandOff.CommandString = sLineItem(1)
                            End If

                        ElseIf sLineItem(0).ToUpper = UCase("Relay.CommandOn.CommandString") _
                        Then
                            If DUTIdx = -1 _
                            Then
                                For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                    ' Same raw storage for the on command. The off and on strings
                                    ' come from separate lines, and if a line is missing its field
                                    ' keeps the value it had before the load.
                                    Configuration.GARVIDEX(i2, GARVIDEXIdx).Relay.CommandOn.CommandString = sLineItem(1)
                                Next
                            Else
                                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).Relay.CommandOn.CommandString = sLineItem(1)
                            End If

                        ElseIf sLineItem(0).ToUpper = UCase("Relay.State") _
                        Then
                            If DUTIdx = -1 _
                            Then
                                For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                    ' The enum name "On_" is compared with its underscore removed,
                                    ' so the file value is "On" in any case. Any other text gives
                                    ' Off.
                                    If sLineItem(1).Trim.ToUpper = GARVIDEXStruct.RelayStruct.RelayStatetypes.On_.ToString.ToUpper.Replace("_", "") Then
                                        Configuration.GARVIDEX(i2, GARVIDEXIdx).Relay.State = GARVIDEXStruct.RelayStruct.RelayStatetypes.On_
                                    Else
                                        Configuration.GARVIDEX(i2, GARVIDEXIdx).Relay.State = GARVIDEXStruct.RelayStruct.RelayStatetypes.Off
                                    End If
                                Next
                            Else
                                ' Single-DUT form of the same comparison. For example, "on" or
                                ' "ON" gives On_, while "1" or "true" gives Off.
                                If sLineItem(1).Trim.ToUpper = GARVIDEXStruct.RelayStruct.RelayStatetypes.On_.ToString.ToUpper.Replace("_", "") Then
                                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).Relay.State = GARVIDEXStruct.RelayStruct.RelayStatetypes.On_
                                Else
                                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).Relay.State = GARVIDEXStruct.RelayStruct.RelayStatetypes.Off
                                End If
                            End If

                        ElseIf sLineItem(0).ToUpper = UCase("GARVIDEX_CommandProcessingTimeoutTime") _
                        Then
                            If DUTIdx = -1 _
                            Then
                                For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                    ' Applies to the unit selected by GARVIDEXIdx, in every DUT or only
                                    ' in the selected one.
                                    Configuration.GARVIDEX(i2, GARVIDEXIdx).CommandProcessingTimeoutTime = Val(sLineItem(1))
                                Next
                            Else
                                ' In the single-DUT branch, only the selected DUT's timeout
                                ' changes. Val gives 0 for "abc" and 30 for "30s".
                                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CommandProcessingTimeoutTime = Val(sLineItem(1))
                            End If


                        ElseIf sLineItem(0).Length > "CANEnabled".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "CANEnabled".Length) = UCase("CANEnabled") _
                        Then
                            ' The port index is only the last character of the key, so only ports
                            ' 0 to 9 can be addressed. For example, "CANEnabled1" selects CAN port
                            ' 1. The length test requires at least one character after the prefix,
                            ' so a bare "CANEnabled" matches nothing here.
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            ' Only the upper bound is checked, against the configured CAN port
                            ' count. A port number at or above that count is ignored without a
                            ' message.
                            If idx < Configuration.NoOfCANPortsPerGARVIDEX _
                            Then
                                ' The port check uses the CAN count in effect when this line is
                                ' read. Port lines placed before NoOfCANPortsPerGARVIDEX are
                                ' therefore judged against the earlier count.
                                If DUTIdx = -1 _
                                Then
                                    ' The loop writes the same flag into unit GARVIDEXIdx of every
                                    ' DUT. With 4 DUTs, one file line produces four writes, for
                                    ' DUTs 0 to 3.
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        ' Only "TRUE" in any case enables the port; any other text
                                        ' disables it.
                                        If sLineItem(1).ToUpper = UCase("True") _
                                        Then
                                            Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).Enabled = True
                                        Else
                                            Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).Enabled = False
                                        End If
                                    Next
                                Else
                                    If sLineItem(1).ToUpper = UCase("True") _
                                    Then
                                        Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).Enabled = True
                                    Else
                                        Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).Enabled = False
                                    End If
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "CANPortName".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "CANPortName".Length) = UCase("CANPortName") _
                        Then
                            ' Same single-digit suffix rule as CANEnabled. The port name is stored
                            ' as written, after trimming.
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            If idx < Configuration.NoOfCANPortsPerGARVIDEX _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        ' Port names are stored as written after trimming, and an
                                        ' empty value stores an empty name.
                                        Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).PortName = sLineItem(1)
                                    Next
                                Else
                                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).PortName = sLineItem(1)
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "CANPortType".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "CANPortType".Length) = UCase("CANPortType") _
                        Then
                            ' Same single-digit suffix rule. For example, "CANPortType0=sw"
                            ' selects SW, and any other value gives HS.
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            If idx < Configuration.NoOfCANPortsPerGARVIDEX _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        ' CANPortTypes.SW.ToString.ToUpper gives "SW", so "sw",
                                        ' "Sw" and "SW" all select SW. "HS" and any misspelling
                                        ' give HS.
                                        If sLineItem(1).ToUpper = CANPortTypes.SW.ToString.ToUpper() _
                                        Then
                                            Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).PortType = CANPortTypes.SW
                                        Else
                                            Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).PortType = CANPortTypes.HS
                                        End If
                                    Next
                                Else
                                    If sLineItem(1).ToUpper = CANPortTypes.SW.ToString.ToUpper() _
                                    Then
                                        Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).PortType = CANPortTypes.SW
                                    Else
                                        Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).PortType = CANPortTypes.HS
                                    End If
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "CANPortSWTransceiverType".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "CANPortSWTransceiverType".Length) = UCase("CANPortSWTransceiverType") _
                        Then
                            ' Only suffix 1 is handled, with no check against the configured port
                            ' count. Lines for any other port are ignored.
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            If idx = 1 _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        ' Sleep, Highspeed and Wakeup are matched
                                        ' case-insensitively. Any other text, including an empty
                                        ' value, gives Normal.
                                        If sLineItem(1).ToUpper = ClassGARVIDEX.CANPortSWTransceiverTypes.Sleep.ToString.ToUpper() _
                                        Then
                                            Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).PortSWTransceiverType = ClassGARVIDEX.CANPortSWTransceiverTypes.Sleep
                                        ElseIf sLineItem(1).ToUpper = ClassGARVIDEX.CANPortSWTransceiverTypes.Highspeed.ToString.ToUpper() _
                                        Then
                                            Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).PortSWTransceiverType = ClassGARVIDEX.CANPortSWTransceiverTypes.Highspeed
                                        ElseIf sLineItem(1).ToUpper = ClassGARVIDEX.CANPortSWTransceiverTypes.Wakeup.ToString.ToUpper() _
                                        Then
                                            Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).PortSWTransceiverType = ClassGARVIDEX.CANPortSWTransceiverTypes.Wakeup
                                        Else
                                            Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).PortSWTransceiverType = ClassGARVIDEX.CANPortSWTransceiverTypes.Normal
                                        End If
                                    Next
                                Else
                                    ' Single-DUT form of the same choice. For example, "WAKEUP"
                                    ' gives Wakeup, and "standby" gives Normal.
                                    If sLineItem(1).ToUpper = ClassGARVIDEX.CANPortSWTransceiverTypes.Sleep.ToString.ToUpper() _
                                    Then
                                        Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).PortSWTransceiverType = ClassGARVIDEX.CANPortSWTransceiverTypes.Sleep
                                    ElseIf sLineItem(1).ToUpper = ClassGARVIDEX.CANPortSWTransceiverTypes.Highspeed.ToString.ToUpper() _
                                    Then
                                        Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).PortSWTransceiverType = ClassGARVIDEX.CANPortSWTransceiverTypes.Highspeed
                                    ElseIf sLineItem(1).ToUpper = ClassGARVIDEX.CANPortSWTransceiverTypes.Wakeup.ToString.ToUpper() _
                                    Then
                                        Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).PortSWTransceiverType = ClassGARVIDEX.CANPortSWTransceiverTypes.Wakeup
                                    Else
                                        Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).PortSWTransceiverType = ClassGARVIDEX.CANPortSWTransceiverTypes.Normal
                                    End If
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "CANBaudRate_Normal".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "CANBaudRate_Normal".Length) = UCase("CANBaudRate_Normal") _
                        Then
                            ' Same single-digit suffix rule. The value goes through
                            ' GetGARVIDEX_CommandContent instead of being stored directly.
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            ' The rate text goes to GetGARVIDEX_CommandContent together with the
                            ' port's BaudRate_Normal field, once per DUT in the all-DUT branch.
                            ' For example, with 2 CAN ports, "CANBaudRate_Normal1" writes port 1
                            ' of unit GARVIDEXIdx.
                            If idx < Configuration.NoOfCANPortsPerGARVIDEX _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).BaudRate_Normal)
                                    Next
                                Else
                                    GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).BaudRate_Normal)
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "CANBaudRate_CANFD".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "CANBaudRate_CANFD".Length) = UCase("CANBaudRate_CANFD") _
                        Then
                            ' Same pattern as the normal baud rate, but for the BaudRate_CANFD
                            ' field. The two prefixes differ right after "CANBaudRate_", and
                            ' neither is a leading part of the other, so their order among the
                            ' branches does not matter.
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            If idx < Configuration.NoOfCANPortsPerGARVIDEX _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).BaudRate_CANFD)
                                    Next
                                Else
                                    GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).BaudRate_CANFD)
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "GARVIDEX423_PortIdx2_3BaudRateSecondary".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "GARVIDEX423_PortIdx2_3BaudRateSecondary".Length) = UCase("GARVIDEX423_PortIdx2_3BaudRateSecondary") _
                        Then
                            ' The prefix itself contains "2_3", but the port digit is still the
                            ' last character of the key. For example,
                            ' "GARVIDEX423_PortIdx2_3BaudRateSecondary2" selects port 2. Any port
                            ' below the CAN port count is accepted.
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            If idx < Configuration.NoOfCANPortsPerGARVIDEX _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        ' The value is stored as raw trimmed text and does not go
                                        ' through GetGARVIDEX_CommandContent.
                                        Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).GARVIDEX423_PortIdx2_3BaudRateSecondary = sLineItem(1)
                                    Next
                                Else
                                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).GARVIDEX423_PortIdx2_3BaudRateSecondary = sLineItem(1)
                                End If
                            End If

                        ElseIf sLineItem(0).Length > "CANMaskMode_GARVIDEX853".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "CANMaskMode_GARVIDEX853".Length) = UCase("CANMaskMode_GARVIDEX853") _
                        Then
                            ' For example, "CANMaskMode_GARVIDEX8531" selects port 1, while
                            ' "CANMaskMode_GARVIDEX8532" is ignored whatever the CAN port count
                            ' is.
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            ' GARVIDEX853 mask mode is accepted only for ports 0 and 1, even when more
                            ' CAN ports are configured.
                            If idx < Configuration.NoOfCANPortsPerGARVIDEX AndAlso idx < 2 _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).MaskMode_GARVIDEX853)
                                    Next
                                Else
                                    GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).MaskMode_GARVIDEX853)
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "CANAcceptID_GARVIDEX853".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "CANAcceptID_GARVIDEX853".Length) = UCase("CANAcceptID_GARVIDEX853") _
                        Then
                            ' These keys take two trailing digits: the next-to-last is the port
                            ' and the last is the slot. For example, "CANAcceptID_GARVIDEX85312" gives
                            ' port 1, slot 2.
                            Dim idx1 As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 2, 1))
                            ' With only one character after the prefix, the next-to-last character
                            ' is the prefix's own final "3". "CANAcceptID_GARVIDEX8532" is
                            ' therefore read as port 3, slot 2, and the port 0 or 1 check ignores
                            ' it. Two trailing digits are needed to address a port here.
                            Dim idx2 As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            ' GARVIDEX853 filters are limited to ports 0 and 1.
                            If idx1 < Configuration.NoOfCANPortsPerGARVIDEX AndAlso idx1 < 2 _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        ' The slot is checked against each unit's own array
                                        ' length, so an out-of-range slot is skipped for that unit
                                        ' without affecting the others.
                                        If idx2 < Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx1).AcceptID_GARVIDEX853.Length _
                                        Then
                                            ' For example, if a unit's accept-ID array holds 4
                                            ' entries, slot digits 0 to 3 are written for that
                                            ' unit and 4 to 9 are skipped.
                                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx1).AcceptID_GARVIDEX853(idx2))
                                        End If
                                    Next
                                Else
                                    If idx2 < Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx1).AcceptID_GARVIDEX853.Length _
                                    Then
                                        GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx1).AcceptID_GARVIDEX853(idx2))
                                    End If
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "CANMask_GARVIDEX853".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "CANMask_GARVIDEX853".Length) = UCase("CANMask_GARVIDEX853") _
                        Then
                            ' Same two-digit port and slot suffix as the accept IDs. For example,
                            ' "CANMask_GARVIDEX85303" gives port 0, slot 3.
                            Dim idx1 As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 2, 1))
                            ' Same single-character case as the accept IDs: "CANMask_GARVIDEX8535"
                            ' is read as port 3, so it is ignored.
                            Dim idx2 As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            If idx1 < Configuration.NoOfCANPortsPerGARVIDEX AndAlso idx1 < 2 _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        If idx2 < Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx1).Mask_GARVIDEX853.Length _
                                        Then
                                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx1).Mask_GARVIDEX853(idx2))
                                        End If
                                    Next
                                Else
                                    ' In the single-DUT branch, the slot is checked only against
                                    ' the selected unit's own mask array length.
                                    If idx2 < Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx1).Mask_GARVIDEX853.Length _
                                    Then
                                        GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx1).Mask_GARVIDEX853(idx2))
                                    End If
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "CANAcceptID_GARVIDEX423".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "CANAcceptID_GARVIDEX423".Length) = UCase("CANAcceptID_GARVIDEX423") _
                        Then
                            ' Same two-digit suffix. For example, "CANAcceptID_GARVIDEX42331" gives
                            ' port 3, slot 1.
                            Dim idx1 As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 2, 1))
                            ' The GARVIDEX423 prefix also ends in "3", so a single trailing digit
                            ' gives port 3. For example, "CANAcceptID_GARVIDEX4232" is read as
                            ' port 3, slot 2, and passes the port check when four CAN ports are
                            ' configured.
                            Dim idx2 As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            ' GARVIDEX423 filters allow ports 0 to 3, the GARVIDEX423 CAN maximum set under
                            ' GARVIDEXModel.
                            If idx1 < Configuration.NoOfCANPortsPerGARVIDEX AndAlso idx1 < 4 _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        If idx2 < Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx1).AcceptID_GARVIDEX423.Length _
                                        Then
                                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx1).AcceptID_GARVIDEX423(idx2))
                                        End If
                                    Next
                                Else
                                    If idx2 < Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx1).AcceptID_GARVIDEX423.Length _
                                    Then
                                        GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx1).AcceptID_GARVIDEX423(idx2))
                                    End If
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "CANMask_GARVIDEX423".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "CANMask_GARVIDEX423".Length) = UCase("CANMask_GARVIDEX423") _
                        Then
                            ' Same two-digit suffix. The port is limited to 0 to 3 and the slot to
                            ' each unit's array length.
                            Dim idx1 As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 2, 1))
                            ' Masks are read the same way. "CANMask_GARVIDEX4231" is port 3, slot
                            ' 1, while "CANMask_GARVIDEX42321" is port 2, slot 1.
                            Dim idx2 As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            If idx1 < Configuration.NoOfCANPortsPerGARVIDEX AndAlso idx1 < 4 _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        If idx2 < Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx1).Mask_GARVIDEX423.Length _
                                        Then
                                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx1).Mask_GARVIDEX423(idx2))
                                        End If
                                    Next
                                Else
                                    If idx2 < Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx1).Mask_GARVIDEX423.Length _
                                    Then
                                        GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx1).Mask_GARVIDEX423(idx2))
                                    End If
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "CANPacingTimer".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "CANPacingTimer".Length) = UCase("CANPacingTimer") _
                        Then
                            ' The pacing timer for each port goes through
                            ' GetGARVIDEX_CommandContent, using the usual single-digit suffix, so
                            ' "CANPacingTimer0" selects port 0.
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            If idx < Configuration.NoOfCANPortsPerGARVIDEX _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).PacingTimer)
                                    Next
                                Else
                                    GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).PacingTimer)
                                End If
                            End If

                        ElseIf sLineItem(0).Length > "CANAEEnableFlg".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "CANAEEnableFlg".Length) = UCase("CANAEEnableFlg") _
                        Then
                            ' Only "TRUE", in any case, sets AEEnableFlg for the port. Any other
                            ' value clears it, for the selected DUT or for all DUTs.
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            If idx < Configuration.NoOfCANPortsPerGARVIDEX _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        If sLineItem(1).ToUpper = UCase("True") _
                                        Then
                                            Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).AEEnableFlg = True
                                        Else
                                            Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).AEEnableFlg = False
                                        End If
                                    Next
                                Else
                                    If sLineItem(1).ToUpper = UCase("True") _
                                    Then
                                        Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).AEEnableFlg = True
                                    Else
                                        Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).AEEnableFlg = False
                                    End If
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "CANRcvFlowControlID".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "CANRcvFlowControlID".Length) = UCase("CANRcvFlowControlID") _
                        Then
                            ' Each matching line also appends one entry to the flow-control list,
                            ' so several lines for the same port build a list in file order.
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            ' RcvFlowControlID itself holds only the value from the latest
                            ' matching line. The array keeps one entry per line.
                            If idx < Configuration.NoOfCANPortsPerGARVIDEX _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        ' The Id parse below reads RcvFlowControlID through its
                                        ' ReplaceNamesValues member after this call. The hex text
                                        ' therefore comes from that member, not directly from the
                                        ' file value.
                                        GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).RcvFlowControlID)

                                        ' IsNothing is checked first because Length cannot be read
                                        ' from an array that was never created. The ReDim on the
                                        ' True branch then makes a one-element array.
                                        If IsNothing(Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).RcvFlowControlIDArray) _
                                        Then
                                            ' When the list does not exist yet, this creates it
                                            ' with one element at index 0.
                                            ReDim Preserve Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).RcvFlowControlIDArray(0)
                                        Else
                                            ' The new upper bound equals the old length, so the
                                            ' list grows by one. For example, length 2 (0..1)
                                            ' becomes length 3 (0..2), and the new entry is the
                                            ' last one.
                                            ReDim Preserve Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).RcvFlowControlIDArray(Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).RcvFlowControlIDArray.Length)
                                        End If

                                        ' The resolved text is read as hexadecimal after spaces
                                        ' are removed. For example, "7 E8" becomes "7E8", which is
                                        ' 2024. Text that is not valid hex makes Convert.ToUInt32
                                        ' throw, which ends the whole load through the Catch.
                                        Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).RcvFlowControlIDArray(Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).RcvFlowControlIDArray.Length - 1).Id _
                                        = Convert.ToUInt32(Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).RcvFlowControlID.ReplaceNamesValues.Trim.Replace(" ", ""), 16)
                                        ' The new entry starts with an empty flow-control packet.
                                        Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).RcvFlowControlIDArray(Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).RcvFlowControlIDArray.Length - 1).FlowControlPacket = ""
                                    Next
                                Else
                                    ' The single-DUT branch runs the same three steps (resolve,
                                    ' grow, parse) only for DUTIdx, so the lists of the other DUTs
                                    ' keep their length.
                                    GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).RcvFlowControlID)

                                    If IsNothing(Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).RcvFlowControlIDArray) _
                                    Then
                                        ReDim Preserve Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).RcvFlowControlIDArray(0)
                                    Else
                                        ' Same one-element growth as in the all-DUT branch, but
                                        ' only for the selected DUT.
                                        ReDim Preserve Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).RcvFlowControlIDArray(Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).RcvFlowControlIDArray.Length)
                                    End If

                                    ' Same hex parsing as above. Invalid text ends the load here
                                    ' as well.
                                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).RcvFlowControlIDArray(Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).RcvFlowControlIDArray.Length - 1).Id _
                                    = Convert.ToUInt32(Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).RcvFlowControlID.ReplaceNamesValues.Trim.Replace(" ", ""), 16)
                                    ' The parse on the line before can throw after the array has
                                    ' grown. In that case the new last entry keeps its default Id,
                                    ' and this assignment does not run.
                                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).RcvFlowControlIDArray(Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).RcvFlowControlIDArray.Length - 1).FlowControlPacket = ""
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "CANPaddingEnFlg".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "CANPaddingEnFlg".Length) = UCase("CANPaddingEnFlg") _
                        Then
                            ' Branches are tried from top to bottom and the first match wins. A
                            ' new prefix key must therefore not be a leading part of a key tested
                            ' further down; for example, a prefix "CANPadding" placed here would
                            ' also catch "CANPaddingByte0". The padding flag itself follows the
                            ' usual rule that only "TRUE" sets it.
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            If idx < Configuration.NoOfCANPortsPerGARVIDEX _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        If sLineItem(1).ToUpper = UCase("True") _
                                        Then
                                            Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).PaddingEnFlg = True
                                        Else
                                            Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).PaddingEnFlg = False
                                        End If
                                    Next
                                Else
                                    If sLineItem(1).ToUpper = UCase("True") _
                                    Then
                                        Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).PaddingEnFlg = True
                                    Else
                                        Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).PaddingEnFlg = False
                                    End If
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "CANPaddingByte".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "CANPaddingByte".Length) = UCase("CANPaddingByte") _
                        Then
                            ' The padding byte text goes through GetGARVIDEX_CommandContent,
                            ' unlike the padding flag, which is decided here by comparing with
                            ' "TRUE".
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            If idx < Configuration.NoOfCANPortsPerGARVIDEX _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).PaddingByte)
                                    Next
                                Else
                                    GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).PaddingByte)
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "CANRcvrMsgMask".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "CANRcvrMsgMask".Length) = UCase("CANRcvrMsgMask") _
                        Then
                            ' The receive mask is stored as text for the port. For example,
                            ' "CANRcvrMsgMask1=FF" stores "FF" on port 1 when at least two CAN
                            ' ports are configured.
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            If idx < Configuration.NoOfCANPortsPerGARVIDEX _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        ' The value is already trimmed when the line is split; the
                                        ' second Trim has no effect.
                                        Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).RcvrMsgMask = sLineItem(1).Trim
                                    Next
                                Else
                                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).RcvrMsgMask = sLineItem(1).Trim
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "CAN_COMLossTime".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "CAN_COMLossTime".Length) = UCase("CAN_COMLossTime") _
                        Then
                            ' Same suffix and port check as the other CAN keys. For example,
                            ' "CAN_COMLossTime0=500" stores 500 on port 0.
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            If idx < Configuration.NoOfCANPortsPerGARVIDEX _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        ' Per-port communication-loss time, stored via Val with no
                                        ' range check.
                                        Configuration.GARVIDEX(i2, GARVIDEXIdx).CAN(idx).COMLossTime = Val(sLineItem(1))
                                    Next
                                Else
                                    ' Val reads leading digits, so "500ms" also gives 500.
                                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(idx).COMLossTime = Val(sLineItem(1))
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "LINEnabled".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "LINEnabled".Length) = UCase("LINEnabled") _
                        Then
                            ' LIN keys use the same single-digit suffix as the CAN keys, checked
                            ' against the configured LIN port count.
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            ' For example, with GARVIDEX843 and its single LIN port, only
                            ' "LINEnabled0" passes, and "LINEnabled1" is ignored.
                            If idx < Configuration.NoOfLINPortsPerGARVIDEX _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        If sLineItem(1).ToUpper = UCase("True") _
                                        Then
                                            Configuration.GARVIDEX(i2, GARVIDEXIdx).LIN(idx).Enabled = True
                                        Else
                                            Configuration.GARVIDEX(i2, GARVIDEXIdx).LIN(idx).Enabled = False
                                        End If
                                    Next
                                Else
                                    If sLineItem(1).ToUpper = UCase("True") _
                                    Then
                                        Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(idx).Enabled = True
                                    Else
                                        Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(idx).Enabled = False
                                    End If
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "LINPortName".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "LINPortName".Length) = UCase("LINPortName") _
                        Then
                            ' LIN port names, like CAN port names, are kept as written after
                            ' trimming.
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            If idx < Configuration.NoOfLINPortsPerGARVIDEX _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        Configuration.GARVIDEX(i2, GARVIDEXIdx).LIN(idx).PortName = sLineItem(1)
                                    Next
                                Else
                                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(idx).PortName = sLineItem(1)
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "LINBaudRate_GARVIDEX853".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "LINBaudRate_GARVIDEX853".Length) = UCase("LINBaudRate_GARVIDEX853") _
                        Then
                            ' The GARVIDEX853 LIN baud text for each port goes through
                            ' GetGARVIDEX_CommandContent. Nothing here checks the selected model,
                            ' so one file can fill both the GARVIDEX853 and the GARVIDEX423 baud
                            ' fields.
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            If idx < Configuration.NoOfLINPortsPerGARVIDEX _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(i2, GARVIDEXIdx).LIN(idx).BaudRate_GARVIDEX853)
                                    Next
                                Else
                                    GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(idx).BaudRate_GARVIDEX853)
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "LINBaudRate_GARVIDEX423".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "LINBaudRate_GARVIDEX423".Length) = UCase("LINBaudRate_GARVIDEX423") _
                        Then
                            ' The GARVIDEX423 LIN baud rate has its own field next to the
                            ' GARVIDEX853 one. For example, "LINBaudRate_GARVIDEX4233" writes port
                            ' 3 when four or more LIN ports are configured.
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            If idx < Configuration.NoOfLINPortsPerGARVIDEX _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(i2, GARVIDEXIdx).LIN(idx).BaudRate_GARVIDEX423)
                                    Next
                                Else
                                    GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(idx).BaudRate_GARVIDEX423)
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "LINChecksumType".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "LINChecksumType".Length) = UCase("LINChecksumType") _
                        Then
                            ' The per-port checksum type is matched by the "LINChecksumType"
                            ' prefix. The plain "ChecksumType" key further down sets the shared
                            ' LIN command instead.
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            If idx < Configuration.NoOfLINPortsPerGARVIDEX _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(i2, GARVIDEXIdx).LIN(idx).ChecksumType)
                                    Next
                                Else
                                    GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(idx).ChecksumType)
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "LINSetMaximumFrameTime_GARVIDEX853_Channel5".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "LINSetMaximumFrameTime_GARVIDEX853_Channel5".Length) = UCase("LINSetMaximumFrameTime_GARVIDEX853_Channel5") _
                        Then
                            ' The prefix itself ends in "Channel5", so the port index is the
                            ' character after it. For example,
                            ' "LINSetMaximumFrameTime_GARVIDEX853_Channel51" selects LIN port 1.
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            ' With GARVIDEX843 and its single LIN port, only the key ending in
                            ' "Channel50" is applied.
                            If idx < Configuration.NoOfLINPortsPerGARVIDEX _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(i2, GARVIDEXIdx).LIN(idx).SetMaximumFrameTime_GARVIDEX853_Channel5)
                                    Next
                                Else
                                    GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(idx).SetMaximumFrameTime_GARVIDEX853_Channel5)
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "LINDisableReceiveIDbytePositioning_GARVIDEX853".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "LINDisableReceiveIDbytePositioning_GARVIDEX853".Length) = UCase("LINDisableReceiveIDbytePositioning_GARVIDEX853") _
                        Then
                            ' The value goes through GetGARVIDEX_CommandContent for each LIN port.
                            ' For example, "LINDisableReceiveIDbytePositioning_GARVIDEX8530"
                            ' selects port 0.
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            If idx < Configuration.NoOfLINPortsPerGARVIDEX _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(i2, GARVIDEXIdx).LIN(idx).DisableReceiveIDbytePositioning_GARVIDEX853)
                                    Next
                                Else
                                    GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(idx).DisableReceiveIDbytePositioning_GARVIDEX853)
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "LINEnableInformIDOnlyByte".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "LINEnableInformIDOnlyByte".Length) = UCase("LINEnableInformIDOnlyByte") _
                        Then
                            ' LINEnableInformIDOnlyByte needs a port digit after the full name.
                            ' The shared command of the same name is set by the
                            ' LIN_CMD_EnableInformIDOnlyByte key instead.
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            If idx < Configuration.NoOfLINPortsPerGARVIDEX _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(i2, GARVIDEXIdx).LIN(idx).EnableInformIDOnlyByte)
                                    Next
                                Else
                                    GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(idx).EnableInformIDOnlyByte)
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "LINSetP4time_GARVIDEX853_Channel5".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "LINSetP4time_GARVIDEX853_Channel5".Length) = UCase("LINSetP4time_GARVIDEX853_Channel5") _
                        Then
                            ' As with the maximum frame time, the port digit follows "Channel5".
                            ' For example, "LINSetP4time_GARVIDEX853_Channel50" selects LIN port 0.
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            If idx < Configuration.NoOfLINPortsPerGARVIDEX _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(i2, GARVIDEXIdx).LIN(idx).SetP4time_GARVIDEX853_Channel5)
                                    Next
                                Else
                                    GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(idx).SetP4time_GARVIDEX853_Channel5)
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "LINSetRcvBufferTimeout".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "LINSetRcvBufferTimeout".Length) = UCase("LINSetRcvBufferTimeout") _
                        Then
                            ' This is the receive-buffer timeout for each LIN port. The shared
                            ' command comes from LIN_CMD_SetRcvBufferTimeout.
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            If idx < Configuration.NoOfLINPortsPerGARVIDEX _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(i2, GARVIDEXIdx).LIN(idx).SetRcvBufferTimeout)
                                    Next
                                Else
                                    GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(idx).SetRcvBufferTimeout)
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "LINPeriodicGroup1Op_GARVIDEX853".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "LINPeriodicGroup1Op_GARVIDEX853".Length) = UCase("LINPeriodicGroup1Op_GARVIDEX853") _
                        Then
                            ' The "1" in "Group1" belongs to the prefix and is not the index. For
                            ' example, "LINPeriodicGroup1Op_GARVIDEX8531" selects LIN port 1.
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            If idx < Configuration.NoOfLINPortsPerGARVIDEX _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(i2, GARVIDEXIdx).LIN(idx).PeriodicGroup1Op_GARVIDEX853)
                                    Next
                                Else
                                    GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(idx).PeriodicGroup1Op_GARVIDEX853)
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "LINEnableLINOperations_GARVIDEX423".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "LINEnableLINOperations_GARVIDEX423".Length) = UCase("LINEnableLINOperations_GARVIDEX423") _
                        Then
                            ' For example, "LINEnableLINOperations_GARVIDEX4237" writes LIN port 7
                            ' only when eight LIN ports are configured.
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            If idx < Configuration.NoOfLINPortsPerGARVIDEX _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(i2, GARVIDEXIdx).LIN(idx).EnableLINOperations_GARVIDEX423)
                                    Next
                                Else
                                    GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(idx).EnableLINOperations_GARVIDEX423)
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "LINPaddingEnFlg".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "LINPaddingEnFlg".Length) = UCase("LINPaddingEnFlg") _
                        Then
                            ' Same rule as the CAN padding flag (only "TRUE" sets it), but checked
                            ' against the LIN port count instead of the CAN one.
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            If idx < Configuration.NoOfLINPortsPerGARVIDEX _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        If sLineItem(1).ToUpper = UCase("True") _
                                        Then
                                            Configuration.GARVIDEX(i2, GARVIDEXIdx).LIN(idx).PaddingEnFlg = True
                                        Else
                                            Configuration.GARVIDEX(i2, GARVIDEXIdx).LIN(idx).PaddingEnFlg = False
                                        End If
                                    Next
                                Else
                                    If sLineItem(1).ToUpper = UCase("True") _
                                    Then
                                        Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(idx).PaddingEnFlg = True
                                    Else
                                        Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(idx).PaddingEnFlg = False
                                    End If
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "LINPaddingByte".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "LINPaddingByte".Length) = UCase("LINPaddingByte") _
                        Then
                            ' The LIN padding byte goes through GetGARVIDEX_CommandContent, like
                            ' the CAN padding byte.
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            If idx < Configuration.NoOfLINPortsPerGARVIDEX _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(i2, GARVIDEXIdx).LIN(idx).PaddingByte)
                                    Next
                                Else
                                    GetGARVIDEX_CommandContent(sLineItem(1), Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(idx).PaddingByte)
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "LIN_COMLossTime".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "LIN_COMLossTime".Length) = UCase("LIN_COMLossTime") _
                        Then
                            ' For example, "LIN_COMLossTime0=1000" stores 1000 on LIN port 0, and
                            ' Val would read "1000ms" as 1000 as well.
                            Dim idx As Integer = Val32(sLineItem(0).Substring(sLineItem(0).Length - 1, 1))
                            If idx < Configuration.NoOfLINPortsPerGARVIDEX _
                            Then
                                If DUTIdx = -1 _
                                Then
                                    For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                        ' Per-port LIN communication-loss time, stored via Val
                                        ' with no range check.
                                        Configuration.GARVIDEX(i2, GARVIDEXIdx).LIN(idx).COMLossTime = Val(sLineItem(1))
                                    Next
                                Else
                                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(idx).COMLossTime = Val(sLineItem(1))
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "KLineEnabled".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "KLineEnabled".Length) = UCase("KLineEnabled") _
                        Then
                            ' K-line keys match by prefix and still need at least one character
                            ' after it. For example, "KLineEnabled0" works but "KLineEnabled" is
                            ' ignored. The trailing character is not used as an index, because
                            ' each unit has one K-line.
                            If DUTIdx = -1 _
                            Then
                                ' Only "TRUE", in any case, enables the K-line; any other value
                                ' disables it. Only unit GARVIDEXIdx is written, in every DUT or
                                ' only in the selected one.
                                For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                    If sLineItem(1).ToUpper = UCase("True") _
                                    Then
                                        Configuration.GARVIDEX(i2, GARVIDEXIdx).KLINE.Enabled = True
                                    Else
                                        Configuration.GARVIDEX(i2, GARVIDEXIdx).KLINE.Enabled = False
                                    End If
                                Next
                            Else
                                If sLineItem(1).ToUpper = UCase("True") _
                                Then
                                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).KLINE.Enabled = True
                                Else
                                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).KLINE.Enabled = False
                                End If
                            End If


                        ElseIf sLineItem(0).Length > "KLinePortName".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "KLinePortName".Length) = UCase("KLinePortName") _
                        Then
                            ' As with KLineEnabled, the key needs a trailing character after
                            ' "KLinePortName", which is then ignored.
                            If DUTIdx = -1 _
                            Then
                                ' The port name is stored as written after trimming, for every DUT
                                ' or only for the selected one.
                                For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                    Configuration.GARVIDEX(i2, GARVIDEXIdx).KLINE.PortName = sLineItem(1)
                                Next
                            Else
                                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).KLINE.PortName = sLineItem(1)
                            End If


                        ElseIf sLineItem(0).Length > "KLINE_COMLossTime".Length _
                        AndAlso sLineItem(0).ToUpper.Substring(0, "KLINE_COMLossTime".Length) = UCase("KLINE_COMLossTime") _
                        Then
                            ' Needs a trailing character after "KLINE_COMLossTime"; the value is
                            ' stored via Val.
                            If DUTIdx = -1 _
                            Then
                                ' Val reads leading digits, so "2000" and "2000ms" both give 2000.
                                ' No range check follows.
                                For i2 As Integer = 0 To TestInfo.NoOfDUTs - 1 Step 1
                                    Configuration.GARVIDEX(i2, GARVIDEXIdx).KLINE.COMLossTime = Val(sLineItem(1))
                                Next
                            Else
                                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).KLINE.COMLossTime = Val(sLineItem(1))
                            End If


                        ElseIf sLineItem(0).ToUpper = UCase("GARVIDEX_CMD_Reset") _
                        Then
                            ' From here on the keys are global command strings; they ignore DUTIdx
                            ' and GARVIDEXIdx.
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CMD.Reset)

                        ElseIf sLineItem(0).ToUpper = UCase("GARVIDEX_RES_Reset") _
                        Then
                            ' Response strings are resolved through the same call as the command
                            ' strings, but the target is Configuration.RES instead of CMD.
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.RES.Reset)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_Mode_GARVIDEX853") _
                        Then
                            ' The CAN_CMD keys here are exact matches, so each must be written in
                            ' full. Case does not matter, because both sides are uppercased.
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.Mode_GARVIDEX853)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_PeriodicGroup1Op_GARVIDEX853") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.PeriodicGroup1Op_GARVIDEX853)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_PeriodicGroup2Op_GARVIDEX853") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.PeriodicGroup2Op_GARVIDEX853)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_RcvFlowControlID_GARVIDEX853") _
                        Then
                            ' This is the shared command string. The per-port flow-control IDs
                            ' come from the CANRcvFlowControlID keys, which also build the Id
                            ' list.
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.RcvFlowControlID_GARVIDEX853)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_DisablePad_GARVIDEX853") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.DisablePad_GARVIDEX853)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_EnablePad_GARVIDEX853") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.EnablePad_GARVIDEX853)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_MM_GARVIDEX853") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.MM_GARVIDEX853)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_DisableAE_GARVIDEX853") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.DisableAE_GARVIDEX853)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_EnableAE_GARVIDEX853") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.EnableAE_GARVIDEX853)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_PeriodicInterval_GARVIDEX853") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.PeriodicInterval_GARVIDEX853)


                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_ACCEPT_ID_11bit_GARVIDEX853") _
                        Then
                            ' Case-insensitive matching means the "11bit" in the key and the
                            ' "11Bit" in the field name need not agree, so
                            ' "CAN_CMD_ACCEPT_ID_11BIT_GARVIDEX853" also matches.
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.ACCEPT_ID_11Bit_GARVIDEX853)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_ACCEPT_ID_29bit_GARVIDEX853") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.ACCEPT_ID_29Bit_GARVIDEX853)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_Mask_11bit_GARVIDEX853") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.Mask_11bit_GARVIDEX853)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_Mask_29bit_GARVIDEX853") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.Mask_29bit_GARVIDEX853)


                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_BAUD_33K_GARVIDEX423_PortIdx2_3") _
                        Then
                            ' These nine keys fill separate baud commands for ports 2 and 3 of
                            ' GARVIDEX423. The plain CAN_CMD_BAUD keys further down fill a
                            ' different set of fields.
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.BAUD_33K_GARVIDEX423_PortIdx2_3)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_BAUD_83K_GARVIDEX423_PortIdx2_3") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.BAUD_83K_GARVIDEX423_PortIdx2_3)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_BAUD_125K_GARVIDEX423_PortIdx2_3") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.BAUD_125K_GARVIDEX423_PortIdx2_3)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_BAUD_250K_GARVIDEX423_PortIdx2_3") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.BAUD_250K_GARVIDEX423_PortIdx2_3)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_BAUD_500K_GARVIDEX423_PortIdx2_3") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.BAUD_500K_GARVIDEX423_PortIdx2_3)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_BAUD_1000K_GARVIDEX423_PortIdx2_3") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.BAUD_1000K_GARVIDEX423_PortIdx2_3)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_BAUD_2M_GARVIDEX423_PortIdx2_3") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.BAUD_2M_GARVIDEX423_PortIdx2_3)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_BAUD_4M_GARVIDEX423_PortIdx2_3") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.BAUD_4M_GARVIDEX423_PortIdx2_3)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_BAUD_8M_GARVIDEX423_PortIdx2_3") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.BAUD_8M_GARVIDEX423_PortIdx2_3)


                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_PeriodicInterval_GARVIDEX423") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.PeriodicInterval_GARVIDEX423)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_ACCEPT_ID_11Bit_GARVIDEX423") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.ACCEPT_ID_11Bit_GARVIDEX423)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_ACCEPT_ID_29Bit_GARVIDEX423") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.ACCEPT_ID_29Bit_GARVIDEX423)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_Mask_11Bit_GARVIDEX423") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.Mask_11Bit_GARVIDEX423)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_Mask_29Bit_GARVIDEX423") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.Mask_29Bit_GARVIDEX423)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_ConfigObjectCANRcv_11Bit_GARVIDEX423") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.ConfigObjectCANRcv_11Bit_GARVIDEX423)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_ConfigObjectCANRcv_29Bit_GARVIDEX423") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.ConfigObjectCANRcv_29Bit_GARVIDEX423)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_ConfigObjectCANXmit_GARVIDEX423") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.ConfigObjectCANXmit_GARVIDEX423)


                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_BAUD_33K") _
                        Then
                            ' The general baud commands cover only 33K to 1000K. The 2M, 4M and 8M
                            ' commands exist only in the PortIdx2_3 set above.
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.BAUD_33K)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_BAUD_83K") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.BAUD_83K)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_BAUD_125K") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.BAUD_125K)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_BAUD_250K") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.BAUD_250K)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_BAUD_500K") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.BAUD_500K)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_BAUD_1000K") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.BAUD_1000K)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_NormalOp") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.NormalOp)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_SWCSleep") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.SWCSleep)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_SWCHighspeed") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.SWCHighSpeed)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_SWCWakeup") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.SWCWakeup)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_SWCNormal") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.SWCNormal)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_CAN1PhysicalLayerSWC") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.CAN1PhysicalLayerSWC)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_CAN1PhysicalLayer2WC") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.CAN1PhysicalLayer2WC)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_CAN2WTransceiverOperationalStatusDisabled") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.CAN2WTransceiverOperationalStatusDisabled)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_CAN2WTransceiverOperationalStatusEnabled") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.CAN2WTransceiverOperationalStatusEnabled)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_PeriodicEnable") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.PeriodicEnable)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_DisableAllPeriodics") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.DisableAllPeriodics)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_EnableAllPeriodics") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.EnableAllPeriodics)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_RcvFlowControlMsg") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.RcvFlowControlMsg)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_CMD_PaddingByte") _
                        Then
                            ' This is the shared padding command. Per-port padding bytes come from
                            ' the CANPaddingByte keys.
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_CMD.PaddingByte)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_RES_Mode") _
                        Then
                            ' CAN_RES keys fill response strings in Configuration.CAN_RES,
                            ' separate from the CAN_CMD command strings.
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_RES.Mode)

                        ElseIf sLineItem(0).ToUpper = UCase("CAN_RES_ACK") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.CAN_RES.ACK)

                        ElseIf sLineItem(0).ToUpper = UCase("LIN_CMD_BAUD_2400_GARVIDEX853_Channel5") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.LIN_CMD.BAUD_2400_GARVIDEX853_Channel5)

                        ElseIf sLineItem(0).ToUpper = UCase("LIN_CMD_BAUD_9600_GARVIDEX853_Channel5") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.LIN_CMD.BAUD_9600_GARVIDEX853_Channel5)

                        ElseIf sLineItem(0).ToUpper = UCase("LIN_CMD_BAUD_19200_GARVIDEX853_Channel5") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.LIN_CMD.BAUD_19200_GARVIDEX853_Channel5)

                        ElseIf sLineItem(0).ToUpper = UCase("LIN_CMD_BAUD_USER_GARVIDEX853_Channel5") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.LIN_CMD.BAUD_USER_GARVIDEX853_Channel5)

                        ElseIf sLineItem(0).ToUpper = UCase("LIN_CMD_SetMaximumFrameTime_GARVIDEX853_Channel5") _
                        Then
                            ' This shared command is set apart from the per-port values read from
                            ' the LINSetMaximumFrameTime_GARVIDEX853_Channel5 keys with a port
                            ' digit.
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.LIN_CMD.SetMaximumFrameTime_GARVIDEX853_Channel5)

                        ElseIf sLineItem(0).ToUpper = UCase("LIN_CMD_SetP4time_GARVIDEX853_Channel5") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.LIN_CMD.SetP4time_GARVIDEX853_Channel5)

                        ElseIf sLineItem(0).ToUpper = UCase("LIN_CMD_PeriodicGroup1Op_GARVIDEX853") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.LIN_CMD.PeriodicGroup1Op_GARVIDEX853)

                        ElseIf sLineItem(0).ToUpper = UCase("LIN_CMD_DisableReceiveIDbytePositioning_GARVIDEX853") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.LIN_CMD.DisableReceiveIDbytePositioning_GARVIDEX853)

                        ElseIf sLineItem(0).ToUpper = UCase("LIN_CMD_BAUD_2400_GARVIDEX423") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.LIN_CMD.BAUD_2400_GARVIDEX423)

                        ElseIf sLineItem(0).ToUpper = UCase("LIN_CMD_BAUD_9600_GARVIDEX423") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.LIN_CMD.BAUD_9600_GARVIDEX423)

                        ElseIf sLineItem(0).ToUpper = UCase("LIN_CMD_BAUD_19200_GARVIDEX423") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.LIN_CMD.BAUD_19200_GARVIDEX423)

                        ElseIf sLineItem(0).ToUpper = UCase("LIN_CMD_BAUD_USER_GARVIDEX423") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.LIN_CMD.BAUD_USER_GARVIDEX423)

                        ElseIf sLineItem(0).ToUpper = UCase("LIN_CMD_EnableLINOperations_GARVIDEX423") _
                        Then
                            ' This shared GARVIDEX423 command is filled separately from the
                            ' per-port LINEnableLINOperations_GARVIDEX423 keys, which need a
                            ' trailing port digit.
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.LIN_CMD.EnableLINOperations_GARVIDEX423)

                        ElseIf sLineItem(0).ToUpper = UCase("ChecksumType") _
                        Then
                            ' This key is matched as plain "ChecksumType", without the LIN_CMD_
                            ' prefix.
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.LIN_CMD.ChecksumType)

                        ElseIf sLineItem(0).ToUpper = UCase("LIN_CMD_SetRcvBufferTimeout") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.LIN_CMD.SetRcvBufferTimeout)

                        ElseIf sLineItem(0).ToUpper = UCase("LIN_CMD_EnableInformIDOnlyByte") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.LIN_CMD.EnableInformIDOnlyByte)

                        ElseIf sLineItem(0).ToUpper = UCase("LIN_CMD_SendRcvCksumToHost") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.LIN_CMD.SendRcvCksumToHost)

                        ElseIf sLineItem(0).ToUpper = UCase("KLINE_CMD_Mode") _
                        Then
                            ' K-line command strings are shared by all DUTs and units, unlike the
                            ' per-unit KLINE fields set by the KLine prefix keys above.
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.KLINE_CMD.Mode)

                        ElseIf sLineItem(0).ToUpper = UCase("KLINE_CMD_BaudRate") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.KLINE_CMD.BaudRate)

                        ElseIf sLineItem(0).ToUpper = UCase("KLINE_CMD_RcvBuffTimeoutCmd") _
                        Then
                            ' This key holds the command text. The millisecond value comes from
                            ' KLINE_CMD_RcvBuffTimeoutms and is stored as a number.
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.KLINE_CMD.RcvBuffTimeoutCmd)

                        ElseIf sLineItem(0).ToUpper = UCase("KLINE_CMD_RcvBuffTimeoutms") _
                        Then
                            ' Values above 255 become 255 and exactly 0 becomes 23. For example,
                            ' 300 becomes 255. Negative values are kept.
                            Configuration.KLINE_CMD.RcvBuffTimeoutms = Val32(sLineItem(1))
                            ' Unlike the other K-line keys, this one is stored as a number through
                            ' Val32 rather than resolved through GetGARVIDEX_CommandContent. For
                            ' example, 255 and 100 are kept, and -5 stays -5.
                            If Configuration.KLINE_CMD.RcvBuffTimeoutms > 255 _
                            Then
                                Configuration.KLINE_CMD.RcvBuffTimeoutms = 255
                            ElseIf Configuration.KLINE_CMD.RcvBuffTimeoutms = 0 _
                            Then
                                Configuration.KLINE_CMD.RcvBuffTimeoutms = 23
                            End If

                        ElseIf sLineItem(0).ToUpper = UCase("KLINE_CMD_XmitCKSumState") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.KLINE_CMD.XmitCKSumState)

                        ElseIf sLineItem(0).ToUpper = UCase("KLINE_CMD_RcvrCKSumState") _
                        Then
                            GetGARVIDEX_CommandContent(sLineItem(1), Configuration.KLINE_CMD.RcvrCKSumState)

                        End If
                    End If
                Loop Until _ConfigReader.Peek = -1

                ' Success is set only after every line has been read without an exception.
                LoadGARVIDEXConfig.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.Success

            End If
        Catch ex As Exception
            ' The status set at the failing stage is kept and only the error text is added, so
            ' callers must check Status rather than _Error alone.
            LoadGARVIDEXConfig._Error = ExceptionToString(ex)
        End Try

' Cleanup runs on success and after an exception, because the Catch does not leave the function.
Done:
        'Close the file
        If Not IsNothing(_ConfigReader) Then _ConfigReader.Close()
        ' Closing the reader already closes the stream; closing an already closed stream again is
        ' allowed.
        If Not IsNothing(_ConfigStream) Then _ConfigStream.Close()

    End Function


#End Region
#End Region

End Class
