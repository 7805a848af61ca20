Imports System.Runtime.InteropServices
Imports FarPoint.Win.Spread
Imports System.IO

Imports System.DateTime
Partial Public Class ClassGARVIDEX

    ''' <summary>
    ''' Writes every GARVIDEX setting held in Configuration to ~GARVIDEXConfiguration.ini in
    ''' Application.StartupPath. It then hands that file to the compare, so GARVIDEXConfiguration.ini is
    ''' saved only when its content changed. Returns True only when GARVIDEXCnt &gt; 0 and the whole temp
    ''' file was written.
    ''' </summary>
    Public Function WriteGARVIDEXConfig() As Boolean
        ' Status is the only value returned. It starts False, and the one statement that sets it
        ' True is the last line inside the Try. So every way out that is not a full write (no AVTs
        ' configured, a failure opening the file, or a throw part way through the text) leaves it
        ' False without any extra code.
        Dim Status As Boolean = False
        ' These are declared outside the Try and start as Nothing so the cleanup after End Try can
        ' tell whether they were created.
        Dim WR As TextWriter = Nothing
        ' The FileStream is kept in its own variable, apart from the writer that wraps it. The
        ' cleanup after End Try can then still close it when the writer was never made, for
        ' example if building the StreamWriter throws after the file was already opened.
        Dim stream As Stream = Nothing
        ' Temp holds one output line at a time. Each setting is first built into Temp and then
        ' written with WriteLine, which adds the line ending. The next assignment replaces it, so
        ' no text carries over from one output line to the next.
        Dim Temp As String
        ' ConfigFileName gets its real value only inside the Try. The paths built after End Try
        ' use it, but that code runs only when Status is True, and by then the assignment at the
        ' top of the Try has already run.
        Dim ConfigFileName As String = ""

        ' With no AVTs configured nothing is written, WR and stream stay Nothing and the function
        ' returns False.
        If Configuration.GARVIDEXCnt > 0 Then
            ' Nothing in the block below checks its own errors. A failure to create the file, a
            ' missing array, an index past the end of an array or a failing conversion all jump to
            ' the empty Catch. The caller then sees only a False return.
            Try

                ' Only the bare file name is set here; the folder is added each time a path is
                ' built. The temp path below and both paths in the save step are derived from this
                ' one value, so a change of name made here reaches all three.
                ConfigFileName = "GARVIDEXConfiguration.ini"
                ' Open file to write
                Dim NoOfCANPorts As Integer = -1
                ' -1 stays when GARVIDEXModelType is none of the three models below, and the port-count
                ' comments then show Default: -1.
                Dim NoOfLINPorts As Integer = -1
                ' These counts only feed the "Default:" text of the port-count comments below; the
                ' values written come from Configuration. GARVIDEX843 gives 2 CAN and 1 LIN, GARVIDEX853
                ' gives 2 and 2, and GARVIDEX423 gives 4 and 8.
                If Configuration.GARVIDEXModelType = GARVIDEXModelTypes.GARVIDEX843 Then 'GARVIDEX843
                    NoOfCANPorts = 2
                    NoOfLINPorts = 1
                ElseIf Configuration.GARVIDEXModelType = GARVIDEXModelTypes.GARVIDEX853 Then  'GARVIDEX853
                    NoOfCANPorts = 2
                    NoOfLINPorts = 2
                ElseIf Configuration.GARVIDEXModelType = GARVIDEXModelTypes.GARVIDEX423 Then   'GARVIDEX423
                    ' The GARVIDEX423 counts, 4 and 8, equal the fixed port loops inside the DUT
                    ' sections (CAN 0 To 3, LIN 0 To 7). For that model the loops write as many
                    ' ports as this default names, and for the other two models they write more
                    ' ports than it names.
                    NoOfCANPorts = 4
                    NoOfLINPorts = 8
                End If

                ' FileMode.Create makes a new temp file or truncates an existing one, so text left
                ' from an earlier run is overwritten. The real configuration file is not opened
                ' here; it is only replaced by the compare at the end.
                stream = New FileStream(Application.StartupPath & "\~" & ConfigFileName, FileMode.Create, FileAccess.Write)
                ' A StreamWriter made from a Stream this way writes UTF-8 without a byte order
                ' mark and keeps text in a buffer, so most lines reach the disk only when it
                ' flushes or is closed after End Try. Every line below is written through WR;
                ' stream is never written to directly.
                WR = New StreamWriter(stream)     ' create wrapper

                ' Lines that start with ";" are INI comment lines. The banner text is fixed, so it
                ' is the same on every run and by itself never makes the new file differ from the
                ' saved one in the compare at the end.
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**                                                          **"
                WR.WriteLine(Temp)
                Temp = ";**                GARVIDEX SETUP                                 **"
                WR.WriteLine(Temp)
                Temp = ";**                                                          **"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)

                ' A blank line separates the banner from the first setting. Each setting below
                ' follows the same two-line pattern: a ";" line that describes it and usually
                ' shows its default, then a "Key = value" line with the configured value.
                Temp = ""
                WR.WriteLine(Temp)
                ' GetNames takes the names straight from the GARVIDEXModelTypes enum, so the list
                ' written below follows the enum at run time. Adding a model to the enum adds it
                ' to this comment line with no change to this function.
                Dim Temps() As String = System.Enum.GetNames(GetType(GARVIDEXModelTypes))
                ' The list starts empty so the loop can append to it. If the loop runs no passes,
                ' the list stays empty and the length test below skips the trim.
                Dim GARVIDEXModelTypesList As String = ""
                ' The loop starts at 1, so the first name of the enum is left out of the list.
                ' GetNames returns the names in order of their values. Example: names X, Y, Z give
                ' "Y,Z,".
                For i = 1 To Temps.Length - 1

                    ' A comma is appended after every name, including the last, so the loop needs
                    ' no test for its final pass. The single extra comma is cut once after the
                    ' loop ends.
                    GARVIDEXModelTypesList &= Temps(i) & ","
                Next
                ' The length test keeps Substring from failing when the enum has only one name and
                ' the list stays empty.
                If GARVIDEXModelTypesList.Length > 0 Then
                    ' Drops the trailing comma left by the loop, so "Y,Z," becomes "Y,Z".
                    If GARVIDEXModelTypesList.Substring(GARVIDEXModelTypesList.Length - 1, 1) = "," Then GARVIDEXModelTypesList = GARVIDEXModelTypesList.Remove(GARVIDEXModelTypesList.Length - 1, 1)
                End If

                ' The list of choices comes from the enum at run time, but the default shown is
                ' fixed to GARVIDEX853 whatever model is configured. The words "for ALL DUTs" are
                ' literal text as well.
                Temp = ";This specifies the GARVIDEX Model Types: " & GARVIDEXModelTypesList & " Default: " & GARVIDEXModelTypes.GARVIDEX853.ToString & " for ALL DUTs"
                WR.WriteLine(Temp)
                ' Enum ToString writes the member name, such as GARVIDEX853. A value that matches no
                ' member is written as its number instead.
                Temp = "GARVIDEXModel = " & Configuration.GARVIDEXModelType.ToString
                ' The key GARVIDEXModel carries the configured model as its enum name. It is the
                ' only key in the file that records which model is set.
                WR.WriteLine(Temp)
                ' The "Default:" values in these comment lines are fixed literals in this
                ' function. Changing a default means changing this text as well.
                Temp = ";This specifies the number of debug AVTs. Set to <0 to use the testinfo.NoOfDuts or set to the Number of AVTs Available Default: " & (-1).ToString
                WR.WriteLine(Temp)
                ' NoOfDebugAVTs is written as stored, so a negative value keeps its minus sign; -1
                ' is written as "NoOfDebugAVTs = -1". Unlike NoOfAVTsPerDut, its value does not
                ' change how many sections this function writes.
                Temp = "NoOfDebugAVTs = " & Configuration.NoOfDebugAVTs.ToString
                WR.WriteLine(Temp)
                Temp = ";This specifies the number of AVTs per DUT Default: " & (1).ToString
                WR.WriteLine(Temp)
                ' NoOfAVTsPerDut is also the bound of the per-DUT For loop below, so the value
                ' written here matches the number of [GARVIDEXOffsetOfDUTIdx] sections under each
                ' [DUTIdx] value. Example: 2 gives offsets 0 and 1 for each DUT. With 0 or less, a
                ' value is still written here but no sections follow.
                Temp = "NoOfAVTsPerDUT = " & Configuration.NoOfAVTsPerDut.ToString
                WR.WriteLine(Temp)
                ' The default shown is the model-based count chosen above, not a fixed number.
                Temp = ";This specifies the number of CAN Ports per GARVIDEX Default: " & NoOfCANPorts.ToString
                WR.WriteLine(Temp)
                ' The value written is Configuration.NoOfCANPortsPerGARVIDEX, which can differ
                ' from the model default in the comment line above. Neither number changes how
                ' many CAN entries the DUT sections hold.
                Temp = "NoOfCANPortsPerGARVIDEX = " & Configuration.NoOfCANPortsPerGARVIDEX.ToString
                WR.WriteLine(Temp)
                Temp = ";This specifies the number of LIN Ports per GARVIDEX Default: " & NoOfLINPorts.ToString
                WR.WriteLine(Temp)
                ' The key written is NoOfAVTLINPortsPerGARVIDEX while the field is NoOfLINPortsPerGARVIDEX.
                ' The key text, not the field name, is what appears in the file.
                Temp = "NoOfAVTLINPortsPerGARVIDEX = " & Configuration.NoOfLINPortsPerGARVIDEX.ToString
                WR.WriteLine(Temp)
                Temp = ";This specifies the IP Addresses Default: " & "192.168.1.70"
                WR.WriteLine(Temp)
                ' IpAddressesSaved is written as it stands, with nothing added or checked, under
                ' the key IpAddresses. A Nothing value leaves the text after " = " empty.
                Temp = "IpAddresses = " & Configuration.IpAddressesSaved
                WR.WriteLine(Temp)
                Temp = ";This specifies the IP Port Default: " & (10001).ToString
                WR.WriteLine(Temp)
                ' IPPort is written with ToString. The comment line above shows the fixed default,
                ' so a reader can compare the two in the file.
                Temp = "IPPort = " & Configuration.IPPort.ToString
                WR.WriteLine(Temp)

                ' ToString drops trailing zeros, so 0.050 is shown as 0.05. It also uses the
                ' current culture, so the decimal separator can be a comma. Non-integer settings
                ' written with ToString follow the same culture.
                Temp = ";This specifies the GARVIDEX Initialize Rcv Msg Time in seconds. Default: " & (0.050).ToString
                WR.WriteLine(Temp)
                ' The key line carries only the number. The unit, seconds, appears only in the
                ' comment line above it.
                Temp = "InitializeRcvMsgTime = " & Configuration.InitializeRcvMsgTime.ToString
                WR.WriteLine(Temp)

                Temp = ";This specifies the GARVIDEX CMD In Between Time Time in seconds. Default: " & (0).ToString
                WR.WriteLine(Temp)
                ' As with InitializeRcvMsgTime, the unit appears only in the comment line. The
                ' default shown is the integer literal 0, so it prints without a decimal part
                ' whatever the culture.
                Temp = "CommandsInBetweenTime = " & Configuration.CommandsInBetweenTime.ToString
                WR.WriteLine(Temp)
                Temp = ";This specifies if Periodic Messages are disabled before sending messages Default: " & (True).ToString
                WR.WriteLine(Temp)
                ' Boolean values are written by ToString as True or False with a capital first
                ' letter. That is the same form as the (True).ToString default in the comment line
                ' above, so defaults and values read alike.
                Temp = "DisablePeriodicsBeforeSendFlg = " & Configuration.DisablePeriodicsBeforeSendFlg.ToString
                WR.WriteLine(Temp)
                Temp = ";This specifies if MultiframePacketDetection is disabled Default: " & (False).ToString
                WR.WriteLine(Temp)
                ' The key text here starts with "Configuration.", so the file line reads
                ' "Configuration.DisableMultiframePacketDetection = " followed by the value. The
                ' ISO15765 keys further down use the same prefixed form, while the other top-level
                ' keys have no prefix.
                Temp = "Configuration.DisableMultiframePacketDetection = " & Configuration.DisableMultiframePacketDetection.ToString
                WR.WriteLine(Temp)
                Temp = ";This specifies if DTCs are Available Default: " & (False).ToString
                WR.WriteLine(Temp)
                ' Each of the remaining flags in this block follows the same pattern: a comment
                ' line with a fixed Boolean default, then the key with the value from
                ' Configuration.
                Temp = "DTCsAvailable = " & Configuration.DTCsAvailable.ToString
                WR.WriteLine(Temp)
                Temp = ";This specifies if BlackBox information is Available Default: " & (False).ToString
                WR.WriteLine(Temp)
                Temp = "BlackBoxAvailable = " & Configuration.BlackBoxAvailable.ToString
                WR.WriteLine(Temp)
                Temp = ";This specifies if to connect on power up Default: " & (False).ToString
                WR.WriteLine(Temp)
                ' ConnectOnPowerup is written as a flag, and ConnectOnPowerupTime next to it holds
                ' the seconds. The time is written whatever the value of the flag.
                Temp = "ConnectOnPowerup = " & Configuration.ConnectOnPowerup.ToString
                WR.WriteLine(Temp)
                Temp = ";This specifies the amount of time in seconds to attempt to connect on power up until a connection is made Default: " & (10).ToString
                WR.WriteLine(Temp)
                Temp = "ConnectOnPowerupTime = " & Configuration.ConnectOnPowerupTime.ToString
                WR.WriteLine(Temp)
                Temp = ";This specifies the amount on time in seconds that the connection must be disconnect before attempting to reconnect Default: " & (1).ToString
                WR.WriteLine(Temp)
                ' DisconnectedTime and ConnectBetweenAttemptTime (next) are written with ToString,
                ' so their text depends on their types in Configuration. Their comment defaults
                ' come from integer literals and print without decimals.
                Temp = "DisconnectedTime = " & Configuration.DisconnectedTime.ToString
                WR.WriteLine(Temp)
                Temp = ";This specifies the amount on time in seconds that the connection will wait before making further attempts to connnect Default: " & (1).ToString
                WR.WriteLine(Temp)
                Temp = "ConnectBetweenAttemptTime = " & Configuration.ConnectBetweenAttemptTime.ToString
                WR.WriteLine(Temp)
                Temp = ";This specifies if a connection that is lost will attempt to connect automatically Default: " & (False).ToString
                WR.WriteLine(Temp)
                ' The flag is written on its own. The three time values above are written whatever
                ' this flag holds.
                Temp = "ConnectOnLostConnectionAutomatic = " & Configuration.ConnectOnLostConnectionAutomatic.ToString
                WR.WriteLine(Temp)
                Temp = ";This specifies the update time between the PC and CTLControl in seconds Default: " & (0.5).ToString
                WR.WriteLine(Temp)
                ' The default 0.5 is printed with ToString in the current culture, so with a comma
                ' decimal separator the comment line reads 0,5. The configured CTLUpdateTime
                ' follows the same rule.
                Temp = "CTLUpdateTime = " & Configuration.CTLUpdateTime.ToString
                WR.WriteLine(Temp)
                Temp = ";This specifies to Write the AVTCMDMessages to a log Default: " & (True).ToString
                WR.WriteLine(Temp)
                ' The key keeps the underscore from the field name, Write_AVTCMDMessages, exactly
                ' as written here.
                Temp = "Write_AVTCMDMessages = " & Configuration.Write_AVTCMDMessages.ToString
                WR.WriteLine(Temp)
                Temp = ";This specifies that ALL DUTInfo is the same for AVTs Default: " & (True).ToString
                WR.WriteLine(Temp)
                ' AllDUTInfoTheSameForAVTs is written here and also decides, further down, whether
                ' one all-DUT section ([DUTIdx] = -1) or one section per DUT is written. So this
                ' value and the shape of the DUT part of the file always agree.
                Temp = "AllDUTInfoTheSameForAVTs = " & Configuration.AllDUTInfoTheSameForAVTs.ToString
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX423BufferXmitBufferObjectCAN0 for GARVIDEX423s Default: " & (2).ToString
                WR.WriteLine(Temp)
                ' The four GARVIDEX423 transmit buffer object settings are top-level values,
                ' written once for the whole file rather than per DUT or per GARVIDEX. Their
                ' comment defaults are 2, 2, 0 and 0 for CAN0 to CAN3.
                Temp = "GARVIDEX423BufferXmitBufferObjectCAN0 = " & Configuration.GARVIDEX423BufferXmitBufferObjectCAN0.ToString
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX423BufferXmitBufferObjectCAN1 for GARVIDEX423s Default: " & (2).ToString
                WR.WriteLine(Temp)
                Temp = "GARVIDEX423BufferXmitBufferObjectCAN1 = " & Configuration.GARVIDEX423BufferXmitBufferObjectCAN1.ToString
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX423BufferXmitBufferObjectCAN2 for GARVIDEX423s Default: " & (0).ToString
                WR.WriteLine(Temp)
                Temp = "GARVIDEX423BufferXmitBufferObjectCAN2 = " & Configuration.GARVIDEX423BufferXmitBufferObjectCAN2.ToString
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX423BufferXmitBufferObjectCAN3 for GARVIDEX423s Default: " & (0).ToString
                WR.WriteLine(Temp)
                Temp = "GARVIDEX423BufferXmitBufferObjectCAN3 = " & Configuration.GARVIDEX423BufferXmitBufferObjectCAN3.ToString

                WR.WriteLine(Temp)
                ' The default shown is the name of Mode15765Types.None.
                Temp = ";This specifies the ISO15765 Type for CAN0 Default: " & ConfigurationStruct.ISO15765CANStruct.Mode15765Types.None.ToString
                WR.WriteLine(Temp)
                ' Type is written as the member name of its enum, which matches the default shown
                ' above, since that default is also a member name. Like the flag above, the key
                ' keeps the "Configuration." prefix.
                Temp = "Configuration.ISO15765CAN0.Type = " & Configuration.ISO15765CAN0.Type.ToString
                WR.WriteLine(Temp)
                ' This comment line has no "Default:" part, unlike the Type line above it.
                Temp = ";This specifies the ISO15765 FlowControl XmitPacket for CAN0 when type is set to ADT"
                WR.WriteLine(Temp)
                ' XmitPacket is written for every CAN channel, whatever that channel's Type is.
                Temp = "Configuration.ISO15765CAN0.FlowControl.XmitPacket = " & Configuration.ISO15765CAN0.FlowControl.XmitPacket.ToString
                WR.WriteLine(Temp)
                Temp = ";This specifies the ISO15765 Type for CAN1 Default: " & ConfigurationStruct.ISO15765CANStruct.Mode15765Types.None.ToString
                WR.WriteLine(Temp)
                Temp = "Configuration.ISO15765CAN1.Type = " & Configuration.ISO15765CAN1.Type.ToString
                WR.WriteLine(Temp)
                Temp = ";This specifies the ISO15765 FlowControl XmitPacket for CAN1 when type is set to ADT"
                WR.WriteLine(Temp)
                ' Channels CAN0 to CAN3 each repeat the same pair, Type then
                ' FlowControl.XmitPacket. The four channels come from four separate fields
                ' (ISO15765CAN0 to ISO15765CAN3), not from an array, so a further channel needs
                ' another block written out here.
                Temp = "Configuration.ISO15765CAN1.FlowControl.XmitPacket = " & Configuration.ISO15765CAN1.FlowControl.XmitPacket.ToString
                WR.WriteLine(Temp)
                Temp = ";This specifies the ISO15765 Type for CAN2 Default: " & ConfigurationStruct.ISO15765CANStruct.Mode15765Types.None.ToString
                WR.WriteLine(Temp)
                Temp = "Configuration.ISO15765CAN2.Type = " & Configuration.ISO15765CAN2.Type.ToString
                WR.WriteLine(Temp)
                Temp = ";This specifies the ISO15765 FlowControl XmitPacket for CAN2 when type is set to ADT"
                WR.WriteLine(Temp)
                Temp = "Configuration.ISO15765CAN2.FlowControl.XmitPacket = " & Configuration.ISO15765CAN2.FlowControl.XmitPacket.ToString
                WR.WriteLine(Temp)
                Temp = ";This specifies the ISO15765 Type for CAN3 Default: " & ConfigurationStruct.ISO15765CANStruct.Mode15765Types.None.ToString
                WR.WriteLine(Temp)
                Temp = "Configuration.ISO15765CAN3.Type = " & Configuration.ISO15765CAN3.Type.ToString
                WR.WriteLine(Temp)
                Temp = ";This specifies the ISO15765 FlowControl XmitPacket for CAN3 when type is set to ADT"
                WR.WriteLine(Temp)
                Temp = "Configuration.ISO15765CAN3.FlowControl.XmitPacket = " & Configuration.ISO15765CAN3.FlowControl.XmitPacket.ToString
                WR.WriteLine(Temp)
                ' n is the value written as [DUTIdx] and j is the first index into
                ' Configuration.GARVIDEX. Both go up by one at the top of each pass, so each starts one
                ' below its first used value. -2 gives a first pass with n = -1, and -1 (set just
                ' below) gives a first pass with n = 0.
                Dim n As Integer = -2
                ' j is kept apart from n because the two must differ in the all-DUTs case. n has
                ' to reach -1 for the [DUTIdx] label, while j has to reach 0 so it indexes the
                ' first element of Configuration.GARVIDEX.
                Dim j As Integer = -1
                ' When AllDUTInfoTheSameForAVTs is True, n stays at -2. The only pass then writes
                ' [DUTIdx] = -1 (all DUTs) using the data of Configuration.GARVIDEX(0, ...). The Loop
                ' Until test n = -1 ends the loop after that pass.
                If Configuration.AllDUTInfoTheSameForAVTs = False Then n = -1
                ' The exit test runs after the body, so every pass up to and including n =
                ' TestForm.TestInfo.NoOfDUTs is written. Example with NoOfDUTs = 3 and
                ' AllDUTInfoTheSameForAVTs False: passes run for n = 0, 1, 2 and 3, so
                ' Configuration.GARVIDEX must accept a first index of 3. With NoOfDUTs = 0, a single
                ' pass for n = 0 is written.
                Do
                    ' n and j move together. Outside the all-DUTs case j always equals n. In the
                    ' all-DUTs case n is -1 while j is 0.
                    n += 1
                    ' Trace with AllDUTInfoTheSameForAVTs True and NoOfDUTs 2: n goes from -2 to
                    ' -1 and j from -1 to 0. One pass is written from Configuration.GARVIDEX(0,
                    ' ...), and the exit test stops on n = -1 without using NoOfDUTs.
                    j += 1
                    ' One full DUT section is written per GARVIDEX attached to the DUT. If
                    ' NoOfAVTsPerDut is 0 or negative this For runs no passes, so the Do loop
                    ' still cycles but writes no DUT sections.
                    For GARVIDEXOffsetOfDUTIdx = 0 To Configuration.NoOfAVTsPerDut - 1
                        ' Each GARVIDEX section starts with a blank line and the same banner. The
                        ' banner never changes between sections, so only the two bracketed lines
                        ' further down tell one section from the next.
                        Temp = ""
                        WR.WriteLine(Temp)
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ";**                                                          **"
                        WR.WriteLine(Temp)
                        Temp = ";**                DUT SETUP SECTION                         **"
                        WR.WriteLine(Temp)
                        Temp = ";**                0 - Based                                 **"
                        WR.WriteLine(Temp)
                        Temp = ";**                                                          **"
                        WR.WriteLine(Temp)
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ""
                        WR.WriteLine(Temp)
                        ' This comment line is written in every section, even one whose [DUTIdx]
                        ' is 0 or more. It explains what -1 means; it does not say which section
                        ' follows.
                        Temp = ";DUTIdx = -1 All DUTs"
                        WR.WriteLine(Temp)
                        ' n is written here, and -1 marks a section that applies to all DUTs. The
                        ' per-setting comment lines print j instead, so in that section they say
                        ' DUTIdx: 0.
                        Temp = "[DUTIdx] = " & n.ToString
                        WR.WriteLine(Temp)
                        ' The offset counts from 0 to NoOfAVTsPerDut - 1 inside each DUT, so a DUT
                        ' section is identified by the pair of bracketed values.
                        Temp = "[GARVIDEXOffsetOfDUTIdx] = " & GARVIDEXOffsetOfDUTIdx.ToString
                        WR.WriteLine(Temp)
                        Temp = ""
                        ' A blank line and two ";" lines separate the bracketed lines from the
                        ' first settings banner.
                        WR.WriteLine(Temp)
                        Temp = ";"
                        WR.WriteLine(Temp)
                        Temp = ";"
                        WR.WriteLine(Temp)
                        ' These model headers only label the file. The settings under each header
                        ' are written for every model, whatever GARVIDEXModelType is.
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ";**                GARVIDEX Settings                              **"
                        WR.WriteLine(Temp)
                        Temp = ";**                GARVIDEX 843 / GARVIDEX853 Only                     **"
                        WR.WriteLine(Temp)
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ";"
                        WR.WriteLine(Temp)
                        Temp = ";"
                        WR.WriteLine(Temp)
                        Temp = ""
                        WR.WriteLine(Temp)
                        ' The comment line prints j and the offset so each setting can be matched
                        ' to its Configuration.GARVIDEX element. These numbers appear only in
                        ' comment lines and never in a key name, so the same keys repeat in every
                        ' section and only the bracketed lines tell the sections apart.
                        Temp = ";This specifies the GARVIDEX command for GARVIDEX MasterTimer for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString
                        WR.WriteLine(Temp)
                        ' Configuration.GARVIDEX is indexed by DUT first and GARVIDEX offset second. j is
                        ' the DUT index, and it is 0 in the all-DUTs section.
                        Temp = "GARVIDEXMasterTimer = " & GetGARVIDEX_CommandContentAsString(Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).MasterTimer)
                        ' MasterTimer goes through GetGARVIDEX_CommandContentAsString, which turns
                        ' the stored command into the text placed after " = ". Most command values
                        ' in this function are written through the same call.
                        WR.WriteLine(Temp)
                        Temp = ";This specifies the GARVIDEX Time value in seconds (def: .02048) for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString
                        WR.WriteLine(Temp)
                        ' The key GARVIDEXMasterTimeBase holds the field MasterTime. It is written with
                        ' plain ToString rather than through GetGARVIDEX_CommandContentAsString.
                        Temp = "GARVIDEXMasterTimeBase = " & Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).MasterTime.ToString
                        WR.WriteLine(Temp)
                        Temp = ";This specifies the Relay Command Off for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString
                        WR.WriteLine(Temp)
                        ' The command string is written as stored, not through
                        ' GetGARVIDEX_CommandContentAsString like the other commands.
                        Temp = "Relay.CommandOff.CommandString = " & Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).Relay.CommandOff.CommandString
                        WR.WriteLine(Temp)
                        Temp = ";This specifies the Relay Command On for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString
                        WR.WriteLine(Temp)
                        ' Like CommandOff above, CommandOn is written raw. If it is Nothing, the
                        ' line ends right after " = ".
                        Temp = "Relay.CommandOn.CommandString = " & Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).Relay.CommandOn.CommandString
                        WR.WriteLine(Temp)
                        Temp = ";This specifies the Relay State for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString
                        WR.WriteLine(Temp)
                        ' Underscores are removed from the enum name before writing, so the value
                        ' in the file is the name without them.
                        Temp = "Relay.State = " & Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).Relay.State.ToString.Replace("_", "")
                        WR.WriteLine(Temp)

                        Temp = ""
                        WR.WriteLine(Temp)
                        Temp = ";"
                        WR.WriteLine(Temp)
                        Temp = ";"
                        WR.WriteLine(Temp)
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ";**                GARVIDEX Settings                              **"
                        WR.WriteLine(Temp)
                        Temp = ";**                GARVIDEX 423 Only                              **"
                        WR.WriteLine(Temp)
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ";"
                        WR.WriteLine(Temp)
                        Temp = ";"
                        WR.WriteLine(Temp)

                        Temp = ""
                        WR.WriteLine(Temp)
                        ' The wording of this comment line is fixed text. j and the offset are
                        ' appended straight after its trailing "xx ", with no "DUTIdx:" label in
                        ' front of j.
                        Temp = ";GARVIDEX_CommandProcessingTimeoutTime sets the time in sec (0 disables) if the GARVIDEX command processing Error occurs: 22 20 xx " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString
                        WR.WriteLine(Temp)
                        ' CommandProcessingTimeoutTime is a plain number written with ToString.
                        ' Per the comment line above, 0 turns the timeout off, and this code
                        ' writes 0 like any other value.
                        Temp = "GARVIDEX_CommandProcessingTimeoutTime = " & Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).CommandProcessingTimeoutTime.ToString
                        WR.WriteLine(Temp)

                        Temp = ""
                        WR.WriteLine(Temp)
                        Temp = ";"
                        WR.WriteLine(Temp)
                        Temp = ";"
                        WR.WriteLine(Temp)
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ";**                GARVIDEX Settings                              **"
                        WR.WriteLine(Temp)
                        Temp = ";**               GARVIDEX 843 / GARVIDEX 853 / GARVIDEX 423                **"
                        WR.WriteLine(Temp)
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ";"
                        WR.WriteLine(Temp)
                        Temp = ";"
                        WR.WriteLine(Temp)
                        Temp = ""
                        WR.WriteLine(Temp)

                        Temp = ""
                        WR.WriteLine(Temp)
                        Temp = ";"
                        WR.WriteLine(Temp)
                        Temp = ";"
                        WR.WriteLine(Temp)
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ";**                                                          **"
                        WR.WriteLine(Temp)
                        Temp = ";**                CAN Settings                              **"
                        WR.WriteLine(Temp)
                        Temp = ";**                                                          **"
                        WR.WriteLine(Temp)
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ";"
                        WR.WriteLine(Temp)
                        Temp = ";"
                        WR.WriteLine(Temp)
                        Temp = ""
                        WR.WriteLine(Temp)

                        ' Four CAN ports are always written, whatever the model or
                        ' NoOfCANPortsPerGARVIDEX. CAN() must therefore hold at least four entries for
                        ' every GARVIDEX, and the later CAN loops rely on the same bound.
                        For GARVIDEXPortIdx = 0 To 3
                            Temp = ";This specifies if CAN is enabled for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " GARVIDEXPortIdx " & GARVIDEXPortIdx.ToString
                            WR.WriteLine(Temp)
                            ' The key is "CANEnabled" followed by the port digit. Example: port 2
                            ' gives a line that starts "CANEnabled2 = ".
                            Temp = "CANEnabled" & GARVIDEXPortIdx.ToString & " = " & Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).CAN(GARVIDEXPortIdx).Enabled.ToString
                            WR.WriteLine(Temp)
                        Next
                        ' The CAN keys are grouped by setting, not by port: all four CANEnabled
                        ' lines come first, then all four CANPortName lines, and so on. A new
                        ' per-port CAN setting needs its own 0 To 3 loop, placed where its group
                        ' should appear in the file.
                        For GARVIDEXPortIdx = 0 To 3
                            Temp = ";This specifies the Port Name for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " GARVIDEXPortIdx " & GARVIDEXPortIdx.ToString
                            WR.WriteLine(Temp)
                            ' The name is concatenated as it stands. A Nothing name adds nothing
                            ' after " = ", because & treats Nothing as an empty string.
                            Temp = "CANPortName" & GARVIDEXPortIdx.ToString & " = " & Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).CAN(GARVIDEXPortIdx).PortName
                            WR.WriteLine(Temp)
                        Next
                        For GARVIDEXPortIdx = 0 To 3
                            Temp = ";This specifies the Port Type for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " GARVIDEXPortIdx " & GARVIDEXPortIdx.ToString
                            WR.WriteLine(Temp)
                            ' The enum name is written in upper case, so the file holds the upper
                            ' case form rather than the name as declared.
                            Temp = "CANPortType" & GARVIDEXPortIdx.ToString & " = " & Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).CAN(GARVIDEXPortIdx).PortType.ToString.ToUpper
                            WR.WriteLine(Temp)
                            ' The SWC transceiver type is written only for port index 1, and no
                            ' other port gets a CANPortSWTransceiverType key.
                            If GARVIDEXPortIdx = 1 Then
                                Temp = ";This specifies the Port SWC Transceiver Type for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " GARVIDEXPortIdx " & GARVIDEXPortIdx.ToString
                                WR.WriteLine(Temp)
                                ' The only key this gives is CANPortSWTransceiverType1, placed
                                ' right after CANPortType1 and before CANPortType2.
                                Temp = "CANPortSWTransceiverType" & GARVIDEXPortIdx.ToString & " = " & Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).CAN(GARVIDEXPortIdx).PortSWTransceiverType.ToString.ToUpper
                                WR.WriteLine(Temp)
                            End If

                        Next
                        For GARVIDEXPortIdx = 0 To 3
                            Temp = ";This specifies the Baudrate for Normal Channels for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " GARVIDEXPortIdx " & GARVIDEXPortIdx.ToString
                            WR.WriteLine(Temp)
                            ' BaudRate_Normal is a command and goes through
                            ' GetGARVIDEX_CommandContentAsString. The key is "CANBaudRate_Normal"
                            ' plus the port digit, for example CANBaudRate_Normal0.
                            Temp = "CANBaudRate_Normal" & GARVIDEXPortIdx.ToString & " = " & GetGARVIDEX_CommandContentAsString(Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).CAN(GARVIDEXPortIdx).BaudRate_Normal)
                            WR.WriteLine(Temp)
                        Next
                        For GARVIDEXPortIdx = 0 To 3
                            Temp = ";This specifies the Baudrate for CANFD channels for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " GARVIDEXPortIdx " & GARVIDEXPortIdx.ToString
                            WR.WriteLine(Temp)
                            ' Both baud rate keys are written for every port whatever the model,
                            ' so each port has a CANBaudRate_Normal line and a CANBaudRate_CANFD
                            ' line, in two separate groups.
                            Temp = "CANBaudRate_CANFD" & GARVIDEXPortIdx.ToString & " = " & GetGARVIDEX_CommandContentAsString(Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).CAN(GARVIDEXPortIdx).BaudRate_CANFD)
                            WR.WriteLine(Temp)
                        Next
                        ' Only port indexes 2 and 3 get this key, matching the "_PortIdx2_3" in
                        ' its name. The value is written as it stands, not through
                        ' GetGARVIDEX_CommandContentAsString.
                        For GARVIDEXPortIdx = 2 To 3
                            Temp = ";This specifies the Secondary Baudrate for CANFD channels for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " GARVIDEXPortIdx " & GARVIDEXPortIdx.ToString
                            WR.WriteLine(Temp)
                            ' Example: port 3 gives the key
                            ' GARVIDEX423_PortIdx2_3BaudRateSecondary3. A Nothing value ends the
                            ' line after " = ".
                            Temp = "GARVIDEX423_PortIdx2_3BaudRateSecondary" & GARVIDEXPortIdx.ToString & " = " & Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).CAN(GARVIDEXPortIdx).GARVIDEX423_PortIdx2_3BaudRateSecondary
                            WR.WriteLine(Temp)
                        Next
                        For GARVIDEXPortIdx = 0 To 3
                            Temp = ";This specifies the Mask Mode GARVIDEX853 for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " GARVIDEXPortIdx " & GARVIDEXPortIdx.ToString
                            WR.WriteLine(Temp)
                            ' MaskMode_GARVIDEX853 is written for all four ports, one key each.
                            ' The accept ID and mask groups that follow vary with the lengths of
                            ' their own arrays.
                            Temp = "CANMaskMode_GARVIDEX853" & GARVIDEXPortIdx.ToString & " = " & GetGARVIDEX_CommandContentAsString(Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).CAN(GARVIDEXPortIdx).MaskMode_GARVIDEX853)
                            WR.WriteLine(Temp)
                        Next
                        For GARVIDEXPortIdx = 0 To 3
                            ' The number of keys follows the array length, so it can differ per
                            ' port. The array itself must exist: .Length on a Nothing array
                            ' throws, which ends the write with Status False.
                            For GARVIDEXMaskFilteridx = 0 To Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).CAN(GARVIDEXPortIdx).AcceptID_GARVIDEX853.Length - 1
                                ' The filter index is appended straight after "GARVIDEX853" in the
                                ' comment text, so filter 0 reads "Accept ID GARVIDEX8530". The
                                ' port index follows further along the line.
                                Temp = ";This specifies the Accept ID GARVIDEX853" & GARVIDEXMaskFilteridx.ToString & " for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " GARVIDEXPortIdx " & GARVIDEXPortIdx.ToString
                                WR.WriteLine(Temp)
                                ' The key is the prefix, the port digit and the filter index run
                                ' together. Example: port 2, filter 3 gives CANAcceptID_GARVIDEX85323.
                                ' Ports are only 0 to 3, so the first digit after the prefix is
                                ' always the port, and filter indexes above 9 still give distinct
                                ' keys.
                                Temp = "CANAcceptID_GARVIDEX853" & GARVIDEXPortIdx.ToString & GARVIDEXMaskFilteridx.ToString & " = " & GetGARVIDEX_CommandContentAsString(Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).CAN(GARVIDEXPortIdx).AcceptID_GARVIDEX853(GARVIDEXMaskFilteridx))
                                WR.WriteLine(Temp)
                            Next
                        Next
                        For GARVIDEXPortIdx = 0 To 3
                            ' The mask array is sized on its own, apart from the accept ID array
                            ' above. This loop reads only Mask_GARVIDEX853.Length, so a port can
                            ' end up with a different number of mask keys than accept ID keys.
                            For GARVIDEXMaskFilteridx = 0 To Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).CAN(GARVIDEXPortIdx).Mask_GARVIDEX853.Length - 1
                                Temp = ";This specifies the Mask GARVIDEX853" & GARVIDEXMaskFilteridx.ToString & " for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " GARVIDEXPortIdx " & GARVIDEXPortIdx.ToString
                                WR.WriteLine(Temp)
                                ' Example: port 1, filter 0 gives CANMask_GARVIDEX85310. The key
                                ' scheme matches the accept IDs, so CANAcceptID and CANMask
                                ' entries for the same port and filter share the same trailing
                                ' digits.
                                Temp = "CANMask_GARVIDEX853" & GARVIDEXPortIdx.ToString & GARVIDEXMaskFilteridx.ToString & " = " & GetGARVIDEX_CommandContentAsString(Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).CAN(GARVIDEXPortIdx).Mask_GARVIDEX853(GARVIDEXMaskFilteridx))
                                WR.WriteLine(Temp)
                            Next
                        Next
                        For GARVIDEXPortIdx = 0 To 3
                            For GARVIDEXMaskFilteridx = 0 To Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).CAN(GARVIDEXPortIdx).AcceptID_GARVIDEX423.Length - 1
                                ' Unset GARVIDEX423 entries are left out, so the filter indexes in the
                                ' keys can have gaps (for example 0, 1, 3). Only the element is
                                ' checked here; the array itself must exist for .Length above.
                                If IsNothing(Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).CAN(GARVIDEXPortIdx).AcceptID_GARVIDEX423(GARVIDEXMaskFilteridx)) = False Then
                                    Temp = ";This specifies the Accept ID GARVIDEX423" & GARVIDEXMaskFilteridx.ToString & " for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " GARVIDEXPortIdx " & GARVIDEXPortIdx.ToString
                                    WR.WriteLine(Temp)
                                    ' Example: port 0, filter 1 gives CANAcceptID_GARVIDEX42301.
                                    ' The conversion runs only after the Nothing test above, so it
                                    ' never receives a Nothing element from this array.
                                    Temp = "CANAcceptID_GARVIDEX423" & GARVIDEXPortIdx.ToString & GARVIDEXMaskFilteridx.ToString & " = " & GetGARVIDEX_CommandContentAsString(Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).CAN(GARVIDEXPortIdx).AcceptID_GARVIDEX423(GARVIDEXMaskFilteridx))
                                    WR.WriteLine(Temp)
                                End If
                            Next
                        Next

                        For GARVIDEXPortIdx = 0 To 3
                            For GARVIDEXMaskFilteridx = 0 To Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).CAN(GARVIDEXPortIdx).Mask_GARVIDEX423.Length - 1
                                ' The same rule as for the GARVIDEX423 accept IDs applies: Nothing
                                ' entries are skipped and their index is missing from the keys.
                                If IsNothing(Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).CAN(GARVIDEXPortIdx).Mask_GARVIDEX423(GARVIDEXMaskFilteridx)) = False Then
                                    Temp = ";This specifies the Mask GARVIDEX423" & GARVIDEXMaskFilteridx.ToString & " for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " GARVIDEXPortIdx " & GARVIDEXPortIdx.ToString
                                    WR.WriteLine(Temp)
                                    ' Example: port 3, filter 2 gives CANMask_GARVIDEX42332. An
                                    ' index that was skipped for Nothing leaves no line, not even
                                    ' a comment line.
                                    Temp = "CANMask_GARVIDEX423" & GARVIDEXPortIdx.ToString & GARVIDEXMaskFilteridx.ToString & " = " & GetGARVIDEX_CommandContentAsString(Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).CAN(GARVIDEXPortIdx).Mask_GARVIDEX423(GARVIDEXMaskFilteridx))
                                    WR.WriteLine(Temp)
                                End If
                            Next
                        Next
                        For GARVIDEXPortIdx = 0 To 3
                            ' This comment line names only the port, with no DUTIdx or offset, so
                            ' its four copies are the same in every section apart from the port
                            ' digit.
                            Temp = ";This specifies the Pacingtimer for GARVIDEX time to wait between messages GARVIDEXPortIdx " & GARVIDEXPortIdx.ToString
                            WR.WriteLine(Temp)
                            ' PacingTimer goes through GetGARVIDEX_CommandContentAsString. The key
                            ' is "CANPacingTimer" plus the port digit.
                            Temp = "CANPacingTimer" & GARVIDEXPortIdx.ToString & " = " & GetGARVIDEX_CommandContentAsString(Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).CAN(GARVIDEXPortIdx).PacingTimer)
                            WR.WriteLine(Temp)
                        Next
                        For GARVIDEXPortIdx = 0 To 3
                            Temp = ";This specifies the AE EnableFlg for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " GARVIDEXPortIdx " & GARVIDEXPortIdx.ToString
                            WR.WriteLine(Temp)
                            ' AEEnableFlg is written with plain ToString. It is set per port and
                            ' per GARVIDEX, while the AE enable and disable commands further down
                            ' are written once for the whole file.
                            Temp = "CANAEEnableFlg" & GARVIDEXPortIdx.ToString & " = " & Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).CAN(GARVIDEXPortIdx).AEEnableFlg.ToString
                            WR.WriteLine(Temp)
                        Next
                        For GARVIDEXPortIdx = 0 To 3
                            Temp = ";This specifies the Flow Control ID for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " GARVIDEXPortIdx " & GARVIDEXPortIdx.ToString
                            WR.WriteLine(Temp)
                            ' RcvFlowControlID is set per port and goes through the command
                            ' conversion. The CAN_CMD_RcvFlowControlID_GARVIDEX853 and
                            ' CAN_CMD_RcvFlowControlMsg keys near the end are written once for the
                            ' whole file.
                            Temp = "CANRcvFlowControlID" & GARVIDEXPortIdx.ToString & " = " & GetGARVIDEX_CommandContentAsString(Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).CAN(GARVIDEXPortIdx).RcvFlowControlID)
                            WR.WriteLine(Temp)
                        Next
                        For GARVIDEXPortIdx = 0 To 3
                            Temp = ";This specifies the PaddingEnFlg for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " GARVIDEXPortIdx " & GARVIDEXPortIdx.ToString
                            WR.WriteLine(Temp)
                            ' The padding flag and the padding byte (next loop) form two separate
                            ' groups. The flag is written with plain ToString and the byte through
                            ' GetGARVIDEX_CommandContentAsString.
                            Temp = "CANPaddingEnFlg" & GARVIDEXPortIdx.ToString & " = " & Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).CAN(GARVIDEXPortIdx).PaddingEnFlg.ToString
                            WR.WriteLine(Temp)
                        Next
                        For GARVIDEXPortIdx = 0 To 3
                            Temp = ";This specifies the Padding Byte for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " GARVIDEXPortIdx " & GARVIDEXPortIdx.ToString
                            WR.WriteLine(Temp)
                            Temp = "CANPaddingByte" & GARVIDEXPortIdx.ToString & " = " & GetGARVIDEX_CommandContentAsString(Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).CAN(GARVIDEXPortIdx).PaddingByte)
                            WR.WriteLine(Temp)
                        Next
                        For GARVIDEXPortIdx = 0 To 3
                            Temp = ";This specifies the CAN Message to Mask during receiving DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " GARVIDEXPortIdx " & GARVIDEXPortIdx.ToString
                            WR.WriteLine(Temp)
                            ' As with the port names, the mask text is concatenated as stored, and
                            ' Nothing leaves the value empty.
                            Temp = "CANRcvrMsgMask" & GARVIDEXPortIdx.ToString & " = " & Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).CAN(GARVIDEXPortIdx).RcvrMsgMask
                            WR.WriteLine(Temp)
                        Next
                        For GARVIDEXPortIdx = 0 To 3
                            Temp = ";CAN_COMLossTime sets the time in sec (0 disables) for the thread to determine that there is no communication activity for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " GARVIDEXPortIdx " & GARVIDEXPortIdx.ToString
                            WR.WriteLine(Temp)
                            ' The time is written with ToString, not as a command, so it follows
                            ' the same culture rule as the other numbers.
                            Temp = "CAN_COMLossTime" & GARVIDEXPortIdx.ToString & " = " & Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).CAN(GARVIDEXPortIdx).COMLossTime.ToString
                            WR.WriteLine(Temp)
                        Next
                        Temp = ""
                        WR.WriteLine(Temp)
                        Temp = ";"
                        WR.WriteLine(Temp)
                        Temp = ";"
                        WR.WriteLine(Temp)
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ";**                                                          **"
                        WR.WriteLine(Temp)
                        Temp = ";**                LIN Settings                              **"
                        WR.WriteLine(Temp)
                        Temp = ";**                                                          **"
                        WR.WriteLine(Temp)
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ";"
                        WR.WriteLine(Temp)
                        Temp = ";"
                        WR.WriteLine(Temp)
                        Temp = ""
                        WR.WriteLine(Temp)
                        ' Eight LIN ports are always written, even for models that report one or
                        ' two, so LIN() must hold at least eight entries for every GARVIDEX.
                        For AVTLINPortIdx = 0 To 7
                            Temp = ";This specifies if LIN is enabled for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " AVTLINPortIdx " & AVTLINPortIdx.ToString
                            WR.WriteLine(Temp)
                            ' The LIN keys follow the CAN layout: the setting name, then a port
                            ' digit from 0 to 7, so the digit is always a single character.
                            ' Example: port 7 gives LINEnabled7.
                            Temp = "LINEnabled" & AVTLINPortIdx.ToString & " = " & Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).LIN(AVTLINPortIdx).Enabled.ToString
                            WR.WriteLine(Temp)
                        Next
                        For AVTLINPortIdx = 0 To 7
                            Temp = ";This specifies the Port Name for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " AVTLINPortIdx " & AVTLINPortIdx.ToString
                            WR.WriteLine(Temp)
                            ' PortName is written raw, as for the CAN port names, so Nothing
                            ' leaves the value empty.
                            Temp = "LINPortName" & AVTLINPortIdx.ToString & " = " & Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).LIN(AVTLINPortIdx).PortName
                            WR.WriteLine(Temp)
                        Next
                        For AVTLINPortIdx = 0 To 7
                            Temp = ";This specifies the LIN BaudRate for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " AVTLINPortIdx " & AVTLINPortIdx.ToString
                            WR.WriteLine(Temp)
                            ' Both model-specific LIN baud rates are written for every port:
                            ' LINBaudRate_GARVIDEX853 here and LINBaudRate_GARVIDEX423 in the next
                            ' loop, each through the command conversion. Their comment lines use
                            ' the same wording, so only the key tells them apart.
                            Temp = "LINBaudRate_GARVIDEX853" & AVTLINPortIdx.ToString & " = " & GetGARVIDEX_CommandContentAsString(Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).LIN(AVTLINPortIdx).BaudRate_GARVIDEX853)
                            WR.WriteLine(Temp)
                        Next
                        For AVTLINPortIdx = 0 To 7
                            Temp = ";This specifies the LIN BaudRate for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " AVTLINPortIdx " & AVTLINPortIdx.ToString
                            WR.WriteLine(Temp)
                            Temp = "LINBaudRate_GARVIDEX423" & AVTLINPortIdx.ToString & " = " & GetGARVIDEX_CommandContentAsString(Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).LIN(AVTLINPortIdx).BaudRate_GARVIDEX423)
                            WR.WriteLine(Temp)
                        Next
                        For AVTLINPortIdx = 0 To 7
                            Temp = ";This specifies if to send the LINChecksumType for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " AVTLINPortIdx " & AVTLINPortIdx.ToString
                            WR.WriteLine(Temp)
                            ' The per-port key is LINChecksumType plus the port digit. The shared
                            ' LIN checksum command written near the end of the file has the bare
                            ' key ChecksumType.
                            Temp = "LINChecksumType" & AVTLINPortIdx.ToString & " = " & GetGARVIDEX_CommandContentAsString(Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).LIN(AVTLINPortIdx).ChecksumType)
                            WR.WriteLine(Temp)
                        Next
                        For AVTLINPortIdx = 0 To 7
                            Temp = ";This specifies if to send the LIN.CMD.SetMaximumFrameTime for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " AVTLINPortIdx " & AVTLINPortIdx.ToString
                            WR.WriteLine(Temp)
                            ' The port digit is appended after "_Channel5", so port 0 gives
                            ' LINSetMaximumFrameTime_GARVIDEX853_Channel50 and port 7 gives
                            ' LINSetMaximumFrameTime_GARVIDEX853_Channel57. "_Channel5" is fixed
                            ' key text for every port.
                            Temp = "LINSetMaximumFrameTime_GARVIDEX853_Channel5" & AVTLINPortIdx.ToString & " = " & GetGARVIDEX_CommandContentAsString(Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).LIN(AVTLINPortIdx).SetMaximumFrameTime_GARVIDEX853_Channel5)
                            WR.WriteLine(Temp)
                        Next
                        For AVTLINPortIdx = 0 To 7
                            Temp = ";This specifies if to send the LINDisableReceiveIDbytePositioning_GARVIDEX853 for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " AVTLINPortIdx " & AVTLINPortIdx.ToString
                            WR.WriteLine(Temp)
                            Temp = "LINDisableReceiveIDbytePositioning_GARVIDEX853" & AVTLINPortIdx.ToString & " = " & GetGARVIDEX_CommandContentAsString(Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).LIN(AVTLINPortIdx).DisableReceiveIDbytePositioning_GARVIDEX853)
                            WR.WriteLine(Temp)
                        Next
                        For AVTLINPortIdx = 0 To 7
                            Temp = ";This specifies if to send the LINEnableInformIDOnlyByte for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " AVTLINPortIdx " & AVTLINPortIdx.ToString
                            WR.WriteLine(Temp)
                            Temp = "LINEnableInformIDOnlyByte" & AVTLINPortIdx.ToString & " = " & GetGARVIDEX_CommandContentAsString(Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).LIN(AVTLINPortIdx).EnableInformIDOnlyByte)
                            WR.WriteLine(Temp)
                        Next
                        For AVTLINPortIdx = 0 To 7
                            Temp = ";This specifies if to send the LINSetP4time_GARVIDEX853_Channel5 for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " AVTLINPortIdx " & AVTLINPortIdx.ToString
                            WR.WriteLine(Temp)
                            ' Same pattern as SetMaximumFrameTime: "_Channel5" stays in the key
                            ' for every port and the port digit follows it. Example: port 3 gives
                            ' LINSetP4time_GARVIDEX853_Channel53.
                            Temp = "LINSetP4time_GARVIDEX853_Channel5" & AVTLINPortIdx.ToString & " = " & GetGARVIDEX_CommandContentAsString(Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).LIN(AVTLINPortIdx).SetP4time_GARVIDEX853_Channel5)
                            WR.WriteLine(Temp)
                        Next
                        For AVTLINPortIdx = 0 To 7
                            Temp = ";This specifies if to send the LINSetRcvBufferTimeout for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " AVTLINPortIdx " & AVTLINPortIdx.ToString
                            WR.WriteLine(Temp)
                            ' This per-port value is separate from the shared
                            ' LIN_CMD_SetRcvBufferTimeout command written once near the end of the
                            ' file.
                            Temp = "LINSetRcvBufferTimeout" & AVTLINPortIdx.ToString & " = " & GetGARVIDEX_CommandContentAsString(Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).LIN(AVTLINPortIdx).SetRcvBufferTimeout)
                            WR.WriteLine(Temp)
                        Next
                        For AVTLINPortIdx = 0 To 7
                            Temp = ";This specifies if to send the LINPeriodicGroup1Op_GARVIDEX853 for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " AVTLINPortIdx " & AVTLINPortIdx.ToString
                            WR.WriteLine(Temp)
                            ' This per-port value is separate from the shared
                            ' LIN_CMD_PeriodicGroup1Op_GARVIDEX853 command written once in the
                            ' protocol part.
                            Temp = "LINPeriodicGroup1Op_GARVIDEX853" & AVTLINPortIdx.ToString & " = " & GetGARVIDEX_CommandContentAsString(Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).LIN(AVTLINPortIdx).PeriodicGroup1Op_GARVIDEX853)
                            WR.WriteLine(Temp)
                        Next
                        For AVTLINPortIdx = 0 To 7
                            Temp = ";This specifies if to send the EnableLINOperations_GARVIDEX423 for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " AVTLINPortIdx " & AVTLINPortIdx.ToString
                            WR.WriteLine(Temp)
                            ' The key has the LIN prefix (LINEnableLINOperations_GARVIDEX423 plus
                            ' the port digit), while the comment line above names it without that
                            ' prefix.
                            Temp = "LINEnableLINOperations_GARVIDEX423" & AVTLINPortIdx.ToString & " = " & GetGARVIDEX_CommandContentAsString(Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).LIN(AVTLINPortIdx).EnableLINOperations_GARVIDEX423)
                            WR.WriteLine(Temp)
                        Next
                        For AVTLINPortIdx = 0 To 7
                            ' This comment line and the two like it below carry no port index. In
                            ' these three groups the eight comment lines are identical, and only
                            ' the trailing digit of the key tells the ports apart.
                            Temp = ";This specifies the PaddingEnFlg for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString
                            WR.WriteLine(Temp)
                            Temp = "LINPaddingEnFlg" & AVTLINPortIdx.ToString & " = " & Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).LIN(AVTLINPortIdx).PaddingEnFlg.ToString
                            WR.WriteLine(Temp)
                        Next
                        For AVTLINPortIdx = 0 To 7
                            Temp = ";This specifies the Padding Byte for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString
                            WR.WriteLine(Temp)
                            Temp = "LINPaddingByte" & AVTLINPortIdx.ToString & " = " & GetGARVIDEX_CommandContentAsString(Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).LIN(AVTLINPortIdx).PaddingByte)
                            WR.WriteLine(Temp)
                        Next
                        For AVTLINPortIdx = 0 To 7
                            Temp = ";LIN_COMLossTime sets the time in sec for the thread to determine that there is no communication activity for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString
                            WR.WriteLine(Temp)
                            ' COMLossTime is written with plain ToString, like CAN_COMLossTime
                            ' above, so it follows the same culture rule.
                            Temp = "LIN_COMLossTime" & AVTLINPortIdx.ToString & " = " & Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).LIN(AVTLINPortIdx).COMLossTime.ToString
                            WR.WriteLine(Temp)
                        Next

                        Temp = ""
                        WR.WriteLine(Temp)
                        Temp = ";"
                        WR.WriteLine(Temp)
                        Temp = ";"
                        WR.WriteLine(Temp)
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ";**                                                          **"
                        WR.WriteLine(Temp)
                        Temp = ";**                KLINE Settings                            **"
                        WR.WriteLine(Temp)
                        Temp = ";**                                                          **"
                        WR.WriteLine(Temp)
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ";**************************************************************"
                        WR.WriteLine(Temp)
                        Temp = ";"
                        WR.WriteLine(Temp)
                        Temp = ";"
                        WR.WriteLine(Temp)
                        Temp = ""
                        WR.WriteLine(Temp)
                        ' K-Line has a single port per GARVIDEX; the loader needs a character after
                        ' the K-line key names, so this index is written after them.
                        Dim AVTKLINEPortIdx As Integer = 0
                        Temp = ";This specifies if KLine is enabled for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " AVTKLINEPortIdx " & AVTKLINEPortIdx.ToString
                        WR.WriteLine(Temp)
                        ' Because AVTKLINEPortIdx is fixed at 0, the K-Line keys are
                        ' KLineEnabled0, KLinePortName0 and KLINE_COMLossTime0 in every section.
                        Temp = "KLineEnabled" & AVTKLINEPortIdx.ToString & " = " & Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).KLINE.Enabled.ToString
                        WR.WriteLine(Temp)
                        Temp = ";This specifies the Port Name for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString & " AVTKLINEPortIdx " & AVTKLINEPortIdx.ToString
                        WR.WriteLine(Temp)
                        ' KLINE is a single structure, not an array like CAN and LIN, so no loop
                        ' is used. PortName is written raw, and Nothing leaves the value empty.
                        Temp = "KLinePortName" & AVTKLINEPortIdx.ToString & " = " & Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).KLINE.PortName
                        WR.WriteLine(Temp)
                        Temp = ";KLINE_COMLossTime sets the time in sec for the thread to determine that there is no communication activity for DUTIdx: " & j.ToString & " GARVIDEXOffsetOfDUTIdx: " & GARVIDEXOffsetOfDUTIdx.ToString
                        WR.WriteLine(Temp)
                        ' This key begins with upper-case "KLINE_" while the two above begin with
                        ' "KLine"; the spelling written here is what appears in the file.
                        Temp = "KLINE_COMLossTime" & AVTKLINEPortIdx.ToString & " = " & Configuration.GARVIDEX(j, GARVIDEXOffsetOfDUTIdx).KLINE.COMLossTime.ToString
                        WR.WriteLine(Temp)


                    Next
                Loop Until (n = -1) Or (n >= TestForm.TestInfo.NoOfDUTs)

                ' Everything from here on is written once, after all DUT sections, and is the same
                ' for every DUT and GARVIDEX.
                Temp = ""
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**                                                          **"
                WR.WriteLine(Temp)
                Temp = ";**                GARVIDEX PROTOCOL SECTION                      **"
                WR.WriteLine(Temp)
                Temp = ";**                                                          **"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ""

                ' The groups below follow in a fixed order: general CMD, general RES, CAN CMD, CAN
                ' RES, LIN CMD and K-Line CMD, each under its own banner.
                Temp = ""
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**                GARVIDEX CMD Settings                          **"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ""
                WR.WriteLine(Temp)

                Temp = ";This specifies the GARVIDEX command for GARVIDEX Reset"
                WR.WriteLine(Temp)
                ' Configuration.CMD.Reset is the only general command written. Like almost
                ' everything in this part, it goes through GetGARVIDEX_CommandContentAsString.
                Temp = "GARVIDEX_CMD_Reset = " & GetGARVIDEX_CommandContentAsString(Configuration.CMD.Reset)
                WR.WriteLine(Temp)

                Temp = ""
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**                GARVIDEX RES Settings                          **"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ""
                WR.WriteLine(Temp)

                Temp = ";This specifies the GARVIDEX command for Receive Reset"
                WR.WriteLine(Temp)
                ' RES.Reset is the only entry under the RES banner.
                Temp = "GARVIDEX_RES_Reset = " & GetGARVIDEX_CommandContentAsString(Configuration.RES.Reset)
                WR.WriteLine(Temp)

                Temp = ""
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**                GARVIDEX CAN CMD Settings                      **"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ""
                WR.WriteLine(Temp)

                ' The outer CAN CMD banner is followed at once by the first model sub-banner. The
                ' sub-banners sort the CAN commands by model, but every command is written
                ' whatever GARVIDEXModelType is.
                Temp = ""
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**                GARVIDEX CAN CMD Settings                      **"
                WR.WriteLine(Temp)
                Temp = ";**                GARVIDEX 843 / GARVIDEX853 Only                     **"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ""
                WR.WriteLine(Temp)

                Temp = ";This specifies the GARVIDEX command for CAN Mode"
                WR.WriteLine(Temp)
                ' Each key here is "CAN_CMD_" followed by the field name of Configuration.CAN_CMD,
                ' apart from letter case in a few keys further down.
                Temp = "CAN_CMD_Mode_GARVIDEX853 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.Mode_GARVIDEX853)
                WR.WriteLine(Temp)

                Temp = ";This specifies the GARVIDEX command for CANx for Periodic Group1 Operations"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_PeriodicGroup1Op_GARVIDEX853 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.PeriodicGroup1Op_GARVIDEX853)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx for Periodic Group2 Operations"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_PeriodicGroup2Op_GARVIDEX853 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.PeriodicGroup2Op_GARVIDEX853)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx Flow Control ID"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_RcvFlowControlID_GARVIDEX853 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.RcvFlowControlID_GARVIDEX853)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx Disable padding"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_DisablePad_GARVIDEX853 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.DisablePad_GARVIDEX853)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx Enable padding"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_EnablePad_GARVIDEX853 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.EnablePad_GARVIDEX853)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx MM"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_MM_GARVIDEX853 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.MM_GARVIDEX853)
                WR.WriteLine(Temp)

                Temp = ";This specifies the GARVIDEX command for CANx Disable AE"
                WR.WriteLine(Temp)
                ' DisableAE and EnableAE are shared commands written once, while the per-port AE
                ' flag lives in the DUT sections.
                Temp = "CAN_CMD_DisableAE_GARVIDEX853 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.DisableAE_GARVIDEX853)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx Enable AE"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_EnableAE_GARVIDEX853 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.EnableAE_GARVIDEX853)
                WR.WriteLine(Temp)

                Temp = ";This specifies the GARVIDEX command for CAN for Periodic Interval GARVIDEX853"
                WR.WriteLine(Temp)
                ' PeriodicInterval_GARVIDEX853 has a GARVIDEX423 counterpart written under its own
                ' key in the next group.
                Temp = "CAN_CMD_PeriodicInterval_GARVIDEX853 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.PeriodicInterval_GARVIDEX853)
                WR.WriteLine(Temp)

                Temp = ";This specifies the GARVIDEX command for CANx Acceptance ID"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_ACCEPT_ID_11Bit_GARVIDEX853 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.ACCEPT_ID_11Bit_GARVIDEX853)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx Acceptance ID"
                WR.WriteLine(Temp)
                ' The key is spelled "29bit" in lower case while the field is ACCEPT_ID_29Bit.
                ' Only the key text written here reaches the file.
                Temp = "CAN_CMD_ACCEPT_ID_29bit_GARVIDEX853 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.ACCEPT_ID_29Bit_GARVIDEX853)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx Mask0"
                WR.WriteLine(Temp)
                ' Here the key has "11Bit" and the field is Mask_11bit, the reverse of the accept
                ' ID line above. Again only the key text reaches the file.
                Temp = "CAN_CMD_Mask_11Bit_GARVIDEX853 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.Mask_11bit_GARVIDEX853)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx Mask0"
                WR.WriteLine(Temp)
                ' Both the key and the field use lower-case "29bit" here.
                Temp = "CAN_CMD_Mask_29bit_GARVIDEX853 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.Mask_29bit_GARVIDEX853)
                WR.WriteLine(Temp)

                Temp = ""
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**                GARVIDEX CAN CMD Settings                      **"
                WR.WriteLine(Temp)
                Temp = ";**                      GARVIDEX 423 Only                        **"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ""
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx 33k Baud"
                WR.WriteLine(Temp)
                ' Each GARVIDEX423 baud command for port indexes 2 and 3 is its own field, one per
                ' rate from 33K up to 8M. The per-port secondary baud rate in the DUT sections is
                ' a separate value.
                Temp = "CAN_CMD_BAUD_33K_GARVIDEX423_PortIdx2_3 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.BAUD_33K_GARVIDEX423_PortIdx2_3)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx 83k Baud"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_BAUD_83K_GARVIDEX423_PortIdx2_3 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.BAUD_83K_GARVIDEX423_PortIdx2_3)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx 125k Baud"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_BAUD_125K_GARVIDEX423_PortIdx2_3 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.BAUD_125K_GARVIDEX423_PortIdx2_3)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx 250k Baud"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_BAUD_250K_GARVIDEX423_PortIdx2_3 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.BAUD_250K_GARVIDEX423_PortIdx2_3)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx 500k Baud"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_BAUD_500K_GARVIDEX423_PortIdx2_3 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.BAUD_500K_GARVIDEX423_PortIdx2_3)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx 1000K Baud"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_BAUD_1000K_GARVIDEX423_PortIdx2_3 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.BAUD_1000K_GARVIDEX423_PortIdx2_3)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx 2M Baud"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_BAUD_2M_GARVIDEX423_PortIdx2_3 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.BAUD_2M_GARVIDEX423_PortIdx2_3)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx 4M Baud"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_BAUD_4M_GARVIDEX423_PortIdx2_3 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.BAUD_4M_GARVIDEX423_PortIdx2_3)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx 8M Baud"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_BAUD_8M_GARVIDEX423_PortIdx2_3 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.BAUD_8M_GARVIDEX423_PortIdx2_3)
                WR.WriteLine(Temp)

                Temp = ";This specifies the GARVIDEX command for CAN for Periodic Interval GARVIDEX423"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_PeriodicInterval_GARVIDEX423 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.PeriodicInterval_GARVIDEX423)
                WR.WriteLine(Temp)

                Temp = ";This specifies the GARVIDEX command for CANx Acceptance ID for 11Bit"
                WR.WriteLine(Temp)
                ' The GARVIDEX423 accept and mask keys keep "Bit" with a capital B, matching their
                ' field names.
                Temp = "CAN_CMD_ACCEPT_ID_11Bit_GARVIDEX423 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.ACCEPT_ID_11Bit_GARVIDEX423)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx Acceptance ID for 29Bit"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_ACCEPT_ID_29Bit_GARVIDEX423 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.ACCEPT_ID_29Bit_GARVIDEX423)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx Mask0 for 11Bit"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_Mask_11Bit_GARVIDEX423 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.Mask_11Bit_GARVIDEX423)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx Mask0 for 29Bit"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_Mask_29Bit_GARVIDEX423 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.Mask_29Bit_GARVIDEX423)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for Config Object CAN Rcv for 11Bit"
                WR.WriteLine(Temp)
                ' ConfigObjectCANRcv has an 11-bit and a 29-bit form, while ConfigObjectCANXmit
                ' below has a single form.
                Temp = "CAN_CMD_ConfigObjectCANRcv_11Bit_GARVIDEX423 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.ConfigObjectCANRcv_11Bit_GARVIDEX423)
                WR.WriteLine(Temp)

                Temp = ";This specifies the GARVIDEX command for Config Object CAN Rcv for 29Bit"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_ConfigObjectCANRcv_29Bit_GARVIDEX423 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.ConfigObjectCANRcv_29Bit_GARVIDEX423)
                WR.WriteLine(Temp)

                Temp = ";This specifies the GARVIDEX command for Config Object CAN Xmit"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_ConfigObjectCANXmit_GARVIDEX423 = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.ConfigObjectCANXmit_GARVIDEX423)
                WR.WriteLine(Temp)


                Temp = ""
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**                GARVIDEX CAN CMD Settings                      **"
                WR.WriteLine(Temp)
                Temp = ";**               GARVIDEX 843 / GARVIDEX 853 / GARVIDEX 423                **"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ""
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx 33k Baud"
                WR.WriteLine(Temp)
                ' These common baud commands stop at 1000K, while the GARVIDEX423 group for port
                ' indexes 2 and 3 above goes up to 8M.
                Temp = "CAN_CMD_BAUD_33K = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.BAUD_33K)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx 83k Baud"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_BAUD_83K = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.BAUD_83K)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx 125k Baud"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_BAUD_125K = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.BAUD_125K)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx 250k Baud"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_BAUD_250K = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.BAUD_250K)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx 500k Baud"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_BAUD_500K = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.BAUD_500K)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx 1000K Baud"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_BAUD_1000K = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.BAUD_1000K)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx for normal operation"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_NormalOp = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.NormalOp)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CAN4 SWC Sleep"
                WR.WriteLine(Temp)
                ' The four SWC commands (Sleep, HighSpeed, Wakeup, Normal) are separate keys.
                ' Their order here sets only their order in the file.
                Temp = "CAN_CMD_SWCSleep = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.SWCSleep)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CAN4 SWC HighSpeed"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_SWCHighSpeed = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.SWCHighSpeed)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CAN4 SWC Wakeup"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_SWCWakeup = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.SWCWakeup)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CAN4 SWC Normal"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_SWCNormal = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.SWCNormal)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CAN1 PhysicalLayer SWC"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_CAN1PhysicalLayerSWC = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.CAN1PhysicalLayerSWC)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CAN1 PhysicalLayer 2WC"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_CAN1PhysicalLayer2WC = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.CAN1PhysicalLayer2WC)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CAN 2W Transceiver Operational Status Disabled"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_CAN2WTransceiverOperationalStatusDisabled = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.CAN2WTransceiverOperationalStatusDisabled)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CAN 2W Transceiver Operational Status Enabled"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_CAN2WTransceiverOperationalStatusEnabled = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.CAN2WTransceiverOperationalStatusEnabled)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CAN for Periodic Enable"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_PeriodicEnable = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.PeriodicEnable)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx for Disable All Periodics"
                WR.WriteLine(Temp)
                ' DisableAllPeriodics and EnableAllPeriodics are written as a pair of keys. They
                ' are separate from the DisablePeriodicsBeforeSendFlg flag written near the top of
                ' the file.
                Temp = "CAN_CMD_DisableAllPeriodics = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.DisableAllPeriodics)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx for Enable All Periodics"
                WR.WriteLine(Temp)
                Temp = "CAN_CMD_EnableAllPeriodics = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.EnableAllPeriodics)
                WR.WriteLine(Temp)
                Temp = ";This specifies the CAN Flow Control Msg"
                WR.WriteLine(Temp)
                ' RcvFlowControlMsg is written once for the file, while the per-port
                ' CANRcvFlowControlID values are in the DUT sections.
                Temp = "CAN_CMD_RcvFlowControlMsg = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.RcvFlowControlMsg)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for CANx padding byte"
                WR.WriteLine(Temp)
                ' CAN_CMD_PaddingByte is the shared command. The per-port CANPaddingByte values in
                ' the DUT sections are written under their own keys.
                Temp = "CAN_CMD_PaddingByte = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_CMD.PaddingByte)
                WR.WriteLine(Temp)

                Temp = ""
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**                GARVIDEX CAN RES Settings                      **"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ""
                WR.WriteLine(Temp)

                Temp = ""
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**                GARVIDEX CAN RES Settings                      **"
                WR.WriteLine(Temp)
                Temp = ";**                GARVIDEX 843 / GARVIDEX853 Only                     **"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ""
                WR.WriteLine(Temp)

                Temp = ""
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**                GARVIDEX CAN RES Settings                      **"
                WR.WriteLine(Temp)
                Temp = ";**                      GARVIDEX 423 Only                        **"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ""
                WR.WriteLine(Temp)

                Temp = ""
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**                GARVIDEX CAN RES Settings                      **"
                WR.WriteLine(Temp)
                Temp = ";**               GARVIDEX 843 / GARVIDEX 853 / GARVIDEX 423                **"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ""
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for Receive CAN Mode"
                WR.WriteLine(Temp)
                ' CAN_RES_Mode and CAN_RES_ACK are the only CAN RES keys in the file.
                Temp = "CAN_RES_Mode = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_RES.Mode)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for Receive CANx ACK"
                WR.WriteLine(Temp)
                Temp = "CAN_RES_ACK = " & GetGARVIDEX_CommandContentAsString(Configuration.CAN_RES.ACK)
                WR.WriteLine(Temp)

                Temp = ""
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**         GARVIDEX LIN CMD Settings                             **"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ""
                WR.WriteLine(Temp)

                Temp = ""
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**                GARVIDEX LIN Settings                          **"
                WR.WriteLine(Temp)
                Temp = ";**                GARVIDEX 843 / GARVIDEX853 Only                     **"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ""
                WR.WriteLine(Temp)

                Temp = ";This specifies the GARVIDEX command for LIN 2400 baud"
                WR.WriteLine(Temp)
                ' Each key in this group is "LIN_CMD_" followed by the field name of
                ' Configuration.LIN_CMD.
                Temp = "LIN_CMD_BAUD_2400_GARVIDEX853_Channel5 = " & GetGARVIDEX_CommandContentAsString(Configuration.LIN_CMD.BAUD_2400_GARVIDEX853_Channel5)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for LIN 9600 baud"
                WR.WriteLine(Temp)
                Temp = "LIN_CMD_BAUD_9600_GARVIDEX853_Channel5 = " & GetGARVIDEX_CommandContentAsString(Configuration.LIN_CMD.BAUD_9600_GARVIDEX853_Channel5)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for LIN 19200 baud"
                WR.WriteLine(Temp)
                Temp = "LIN_CMD_BAUD_19200_GARVIDEX853_Channel5 = " & GetGARVIDEX_CommandContentAsString(Configuration.LIN_CMD.BAUD_19200_GARVIDEX853_Channel5)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for LIN USER baud"
                WR.WriteLine(Temp)
                Temp = "LIN_CMD_BAUD_USER_GARVIDEX853_Channel5 = " & GetGARVIDEX_CommandContentAsString(Configuration.LIN_CMD.BAUD_USER_GARVIDEX853_Channel5)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for LIN maximum Frame Time"
                WR.WriteLine(Temp)
                ' This shared command and the per-port LINSetMaximumFrameTime_GARVIDEX853_Channel5
                ' keys in the DUT sections are separate values under different keys.
                Temp = "LIN_CMD_SetMaximumFrameTime_GARVIDEX853_Channel5 = " & GetGARVIDEX_CommandContentAsString(Configuration.LIN_CMD.SetMaximumFrameTime_GARVIDEX853_Channel5)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for LIN Set P4 Time"
                WR.WriteLine(Temp)
                Temp = "LIN_CMD_SetP4time_GARVIDEX853_Channel5 = " & GetGARVIDEX_CommandContentAsString(Configuration.LIN_CMD.SetP4time_GARVIDEX853_Channel5)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for LIN Periodic Group1 Operations type"
                WR.WriteLine(Temp)
                Temp = "LIN_CMD_PeriodicGroup1Op_GARVIDEX853 = " & GetGARVIDEX_CommandContentAsString(Configuration.LIN_CMD.PeriodicGroup1Op_GARVIDEX853)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for LIN to Disable Receive ID byte Positioning"
                WR.WriteLine(Temp)
                Temp = "LIN_CMD_DisableReceiveIDbytePositioning_GARVIDEX853 = " & GetGARVIDEX_CommandContentAsString(Configuration.LIN_CMD.DisableReceiveIDbytePositioning_GARVIDEX853)
                WR.WriteLine(Temp)
                Temp = ""
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**                GARVIDEX LIN Settings                          **"
                WR.WriteLine(Temp)
                Temp = ";**                      GARVIDEX 423 Only                        **"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ""
                WR.WriteLine(Temp)

                Temp = ";This specifies the GARVIDEX command for LIN 2400 baud"
                WR.WriteLine(Temp)
                ' The GARVIDEX423 LIN baud commands stop at 19200 and have no USER rate, unlike
                ' the GARVIDEX853 group above.
                Temp = "LIN_CMD_BAUD_2400_GARVIDEX423 = " & GetGARVIDEX_CommandContentAsString(Configuration.LIN_CMD.BAUD_2400_GARVIDEX423)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for LIN 9600 baud"
                WR.WriteLine(Temp)
                Temp = "LIN_CMD_BAUD_9600_GARVIDEX423 = " & GetGARVIDEX_CommandContentAsString(Configuration.LIN_CMD.BAUD_9600_GARVIDEX423)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for LIN 19200 baud"
                WR.WriteLine(Temp)
                Temp = "LIN_CMD_BAUD_19200_GARVIDEX423 = " & GetGARVIDEX_CommandContentAsString(Configuration.LIN_CMD.BAUD_19200_GARVIDEX423)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for Enable LIN Operations for GARVIDEX423"
                WR.WriteLine(Temp)
                Temp = "LIN_CMD_EnableLINOperations_GARVIDEX423 = " & GetGARVIDEX_CommandContentAsString(Configuration.LIN_CMD.EnableLINOperations_GARVIDEX423)
                WR.WriteLine(Temp)
                Temp = ""
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**                GARVIDEX LIN Settings                          **"
                WR.WriteLine(Temp)
                Temp = ";**               GARVIDEX 843 / GARVIDEX 853 / GARVIDEX 423                **"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ""
                WR.WriteLine(Temp)

                Temp = ";This specifies the GARVIDEX command for LIN ChecksumType"
                WR.WriteLine(Temp)
                ' Unlike its neighbours, this key has no "LIN_CMD_" prefix, although the value
                ' comes from Configuration.LIN_CMD.ChecksumType.
                Temp = "ChecksumType = " & GetGARVIDEX_CommandContentAsString(Configuration.LIN_CMD.ChecksumType)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for LIN  RcvBufferTimeout"
                WR.WriteLine(Temp)
                Temp = "LIN_CMD_SetRcvBufferTimeout = " & GetGARVIDEX_CommandContentAsString(Configuration.LIN_CMD.SetRcvBufferTimeout)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for LIN to Enable Inform Host of an ID Only Byte"
                WR.WriteLine(Temp)
                Temp = "LIN_CMD_EnableInformIDOnlyByte = " & GetGARVIDEX_CommandContentAsString(Configuration.LIN_CMD.EnableInformIDOnlyByte)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for LIN to SendRcvCksum to Host"
                WR.WriteLine(Temp)
                ' SendRcvCksumToHost has no per-port counterpart in the DUT sections.
                Temp = "LIN_CMD_SendRcvCksumToHost = " & GetGARVIDEX_CommandContentAsString(Configuration.LIN_CMD.SendRcvCksumToHost)
                WR.WriteLine(Temp)


                Temp = ""
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**         GARVIDEX KLine CMD Settings                           **"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";**************************************************************"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ";"
                WR.WriteLine(Temp)
                Temp = ""
                WR.WriteLine(Temp)

                Temp = ";This specifies the GARVIDEX command for KWP Mode (KLine)"
                WR.WriteLine(Temp)
                ' KLINE_CMD holds the K-Line commands shared by all AVTs. The per-GARVIDEX K-Line
                ' settings were written inside the DUT loop.
                Temp = "KLINE_CMD_Mode = " & GetGARVIDEX_CommandContentAsString(Configuration.KLINE_CMD.Mode)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for KWP Mode Baud Rate"
                WR.WriteLine(Temp)
                ' The baud rate command is shared by all AVTs. The per-GARVIDEX K-Line sections
                ' hold no baud setting.
                Temp = "KLINE_CMD_BaudRate = " & GetGARVIDEX_CommandContentAsString(Configuration.KLINE_CMD.BaudRate)
                WR.WriteLine(Temp)

                Temp = ";This specifies the GARVIDEX recieve buffer timeout command for KWP Mode"
                WR.WriteLine(Temp)
                ' RcvBuffTimeoutCmd is the command. The next key, RcvBuffTimeoutms, holds the
                ' number of milliseconds that goes with it.
                Temp = "KLINE_CMD_RcvBuffTimeoutCmd = " & GetGARVIDEX_CommandContentAsString(Configuration.KLINE_CMD.RcvBuffTimeoutCmd)
                WR.WriteLine(Temp)

                Temp = ";This specifies the GARVIDEX recieve buffer timeout in ms for KWP Mode (1 - 255 Default:23)"
                WR.WriteLine(Temp)
                ' This is a plain number rather than a command. The 1 to 255 range in the comment
                ' above is not checked here.
                Temp = "KLINE_CMD_RcvBuffTimeoutms = " & Configuration.KLINE_CMD.RcvBuffTimeoutms.ToString
                WR.WriteLine(Temp)

                Temp = ";This specifies the GARVIDEX command for KWP Transmit Chksum State"
                WR.WriteLine(Temp)
                ' The transmit and receive checksum states are two separate commands under two
                ' keys.
                Temp = "KLINE_CMD_XmitCKSumState = " & GetGARVIDEX_CommandContentAsString(Configuration.KLINE_CMD.XmitCKSumState)
                WR.WriteLine(Temp)
                Temp = ";This specifies the GARVIDEX command for KWP Receive Chksum State"
                WR.WriteLine(Temp)
                ' This is the last setting written. The statement after it marks the temp file as
                ' complete.
                Temp = "KLINE_CMD_RcvrCKSumState = " & GetGARVIDEX_CommandContentAsString(Configuration.KLINE_CMD.RcvrCKSumState)
                WR.WriteLine(Temp)


                ' This is set only after the last line is written. Any exception above jumps past
                ' it, leaves Status False and skips the save after End Try.
                Status = True
            Catch ex As Exception
            End Try
        End If

        ' Closing the StreamWriter flushes its buffered text and also closes the FileStream under
        ' it, so the stream.Close that follows acts on an already closed stream, which a Stream
        ' accepts. Both Nothing checks are needed. When GARVIDEXCnt is 0 neither object is ever
        ' created, and the Try can fail before either one exists.
        If IsNothing(WR) = False Then WR.Close()
        ' This cleanup sits after End Try rather than in a Finally, yet it still runs on every
        ' path. The empty Catch swallows all exceptions, so control always falls through to here.
        If IsNothing(stream) = False Then stream.Close()
        ' The writer is closed above before this point because the compare reads the temp file.
        ' With the writer still open, part of the text could still sit in its buffer. Only a fully
        ' written temp file (Status True) goes on to the compare, so a failure part way through
        ' never reaches GARVIDEXConfiguration.ini.
        If Status = True Then
            ' These paths must match the one opened above. The temp copy is the same name with "~"
            ' in front, and both are in Application.StartupPath. Example: GARVIDEXConfiguration.ini is
            ' staged as ~GARVIDEXConfiguration.ini.
            Dim NewFilePathName As String = Application.StartupPath & "\~" & ConfigFileName
            ' This function never opens OutputFilePathName itself. Only the compare call below
            ' works with it.
            Dim OutputFilePathName As String = Application.StartupPath & "\" & ConfigFileName
            ' The structure starts as Nothing and is passed to the compare. This function never
            ' reads it afterwards, so whatever the call leaves in it is dropped when the function
            ' returns.
            Dim TheTestScriptsContentStatusStruct As TestForm.PIFStruct.TestScriptStruct.TestScriptsContentStatusStruct = Nothing
            ' The output file is written only when its content differs from the new temp file, so
            ' an unchanged configuration leaves GARVIDEXConfiguration.ini as it is.
            TesterCommonFunctions.CompareIfFilesContentsAreTheSameAndSaveIfNot(NewFilePathName, OutputFilePathName, TheTestScriptsContentStatusStruct)
        End If
        ' True means the temp file was written completely. It does not carry the result of the
        ' compare and save above.
        Return Status
    End Function

End Class
