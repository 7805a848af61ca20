' Generates six example command scripts for the GARVIDEX interface as .dwn text files in the
' AVTdwnFiles folder under the application's startup path: two LIN periodic-message setups, three
' CAN communication examples and a CAN periodic message with a rolling counter and a CRC. Each
' private method builds its file from scratch in the same way: it opens a FileStream in Create
' mode, wraps it in a StreamWriter, writes comment lines and hex command lines in a fixed order,
' then closes the writer and the stream. The methods share no state and do not call each other, so
' they can run in any order, and each one overwrites only its own file. Any exception during
' creation or writing is swallowed, so a caller gets no signal when a file is missing or cut
' short.
Partial Class GARVIDEXControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Writes a script that sets up LIN1 as slave, with five periodic packet entries and their
    ''' enables, and then LIN0 as master, with five packet entries, an interval count for each, and
    ''' their enables. The slave section comes first, so its entries are loaded and enabled before
    ''' any master entry appears. Within each section the channel settings come before the packet
    ''' entries, and the enable lines come last.
    ''' </summary>
    Private Sub PeriodicSetup_DropPackets_LIN0M_LIN1S()
        ' Both handles start as Nothing so the cleanup after the Try can tell which of them were
        ' actually opened.
        Dim sw As IO.TextWriter = Nothing
        Dim fs As IO.Stream = Nothing
        ' Any exception from here to the end of the block goes to the empty handler below, so the
        ' method still returns normally and falls through to the cleanup, leaving either no file
        ' or one holding only the lines already flushed.
        Try
            ' FileMode.Create replaces an existing file of this name, so rerunning the method
            ' regenerates it instead of appending to it. The folder is not created here; if
            ' AVTdwnFiles does not exist the constructor throws, the handler swallows the
            ' exception, and no file is written.
            fs = New IO.FileStream(Application.StartupPath & "\AVTdwnFiles\PeriodicSetup_DropPackets_LIN0M_LIN1S.dwn", IO.FileMode.Create, IO.FileAccess.Write)
            ' StreamWriter buffers its text and writes UTF-8 by default; the lines are only
            ' certain to reach the disk once the writer is closed in the cleanup.
            sw = New IO.StreamWriter(fs)
            ' Each entry is assigned to this one string and written at once. Lines starting with a
            ' semicolon are comment lines in the script, the others are hex command bytes
            ' separated by single spaces, and empty lines only separate groups.
            Dim DwnFileData As String


            DwnFileData = ";Set Up LIN1 as Slave"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Enable LIN operations 425"
            sw.WriteLine(DwnFileData)
            ' Every channel setting line in this slave section carries 07 as its third byte, where
            ' the matching line of the master section below carries 05; the other bytes of each
            ' pair are identical.
            DwnFileData = "53 69 07 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Select LIN Baud Rate 19200"
            sw.WriteLine(DwnFileData)
            DwnFileData = "53 50 07 03"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Select LIN ChecksumType"
            sw.WriteLine(DwnFileData)
            DwnFileData = "53 5A 07 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Set LIN Query for ID byte only"
            sw.WriteLine(DwnFileData)
            DwnFileData = "53 66 07 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";SetRcvBufferTimeout"
            sw.WriteLine(DwnFileData)
            DwnFileData = "53 02 07 03"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";GetLINPeriodicPacketToSend"
            sw.WriteLine(DwnFileData)
            ' The five slave packet lines differ only in the fourth byte (01 to 05), the sixth
            ' byte (1F, 5E, DD, 9C, 5B) and the data after it, which steps by one for each slot:
            ' 17 and F1 for slot 01, 27 and F2 for slot 02, and so on. The master entry with the
            ' same fourth byte ends in that same sixth byte.
            DwnFileData = "7D 18 07 01 00 1F 17 F1 E1 D1 C1 B1 A1 91"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";GetLINPeriodicPacketToSend"
            sw.WriteLine(DwnFileData)
            DwnFileData = "7D 18 07 02 00 5E 27 F2 E2 D2 C2 B2 A2 92"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";GetLINPeriodicPacketToSend"
            sw.WriteLine(DwnFileData)
            DwnFileData = "7D 18 07 03 00 DD 37 F3 E3 D3 C3 B3 A3 93"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";GetLINPeriodicPacketToSend"
            sw.WriteLine(DwnFileData)
            DwnFileData = "7D 18 07 04 00 9C 47 F4 E4 D4 C4 B4 A4 94"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";GetLINPeriodicPacketToSend"
            sw.WriteLine(DwnFileData)
            DwnFileData = "7D 18 07 05 00 5B 57 F5 E5 D5 C5 B5 A5 95"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Enable the periodic message"
            sw.WriteLine(DwnFileData)
            ' The enable lines follow all five packet lines, so each slot is already loaded when
            ' it is switched on; their fourth byte runs 01 to 05 in the same order as the packet
            ' lines.
            DwnFileData = "74 1A 07 01 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Enable the periodic message"
            sw.WriteLine(DwnFileData)
            DwnFileData = "74 1A 07 02 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Enable the periodic message"
            sw.WriteLine(DwnFileData)
            DwnFileData = "74 1A 07 03 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Enable the periodic message"
            sw.WriteLine(DwnFileData)
            DwnFileData = "74 1A 07 04 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Enable the periodic message"
            sw.WriteLine(DwnFileData)
            DwnFileData = "74 1A 07 05 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            ' This extra empty line, after the one that closed the last enable entry, leaves a
            ' double gap between the slave and master sections; it carries no command.
            sw.WriteLine("")
            DwnFileData = ";Set Up LIN0 as Master"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Enable LIN operations 425"
            sw.WriteLine(DwnFileData)
            DwnFileData = "53 69 05 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Select LIN Baud Rate 19230"
            sw.WriteLine(DwnFileData)
            DwnFileData = "53 50 05 03"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Select LIN ChecksumType"
            sw.WriteLine(DwnFileData)
            DwnFileData = "53 5A 05 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Set LIN Query for ID byte only"
            sw.WriteLine(DwnFileData)
            DwnFileData = "53 66 05 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";SetRcvBufferTimeout"
            sw.WriteLine(DwnFileData)
            DwnFileData = "53 02 05 03"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";GetLINPeriodicPacketToSend"
            sw.WriteLine(DwnFileData)
            ' Master entries are shorter than the slave ones: after 18 and the 05 third byte they
            ' hold the slot number, 01, and one byte, where the slave lines hold 00, that byte and
            ' eight data bytes.
            DwnFileData = "75 18 05 01 01 1F"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";GetLINPeriodicPacketToSend"
            sw.WriteLine(DwnFileData)
            DwnFileData = "75 18 05 02 01 5E"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";GetLINPeriodicPacketToSend"
            sw.WriteLine(DwnFileData)
            DwnFileData = "75 18 05 03 01 DD"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";GetLINPeriodicPacketToSend"
            sw.WriteLine(DwnFileData)
            DwnFileData = "75 18 05 04 01 9C"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";GetLINPeriodicPacketToSend"
            sw.WriteLine(DwnFileData)
            DwnFileData = "75 18 05 05 01 5B"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Set Periodic message interval count"
            sw.WriteLine(DwnFileData)
            ' All five interval lines end in 00 32, the same pair the CRC script labels as a 50 ms
            ' interval (32 hex is 50 decimal); changing one slot's interval means editing only its
            ' own line.
            DwnFileData = "75 1B 05 01 00 32"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Set Periodic message interval count"
            sw.WriteLine(DwnFileData)
            DwnFileData = "75 1B 05 02 00 32"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Set Periodic message interval count"
            sw.WriteLine(DwnFileData)
            DwnFileData = "75 1B 05 03 00 32"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Set Periodic message interval count"
            sw.WriteLine(DwnFileData)
            DwnFileData = "75 1B 05 04 00 32"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Set Periodic message interval count"
            sw.WriteLine(DwnFileData)
            DwnFileData = "75 1B 05 05 00 32"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Enable the periodic message"
            sw.WriteLine(DwnFileData)
            ' The master enables come after all the interval counts, so each slot has its interval
            ' set before it is switched on. This is the last command of the file, and no empty
            ' line is written after it.
            DwnFileData = "74 1A 05 01 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Enable the periodic message"
            sw.WriteLine(DwnFileData)
            DwnFileData = "74 1A 05 02 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Enable the periodic message"
            sw.WriteLine(DwnFileData)
            DwnFileData = "74 1A 05 03 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Enable the periodic message"
            sw.WriteLine(DwnFileData)
            DwnFileData = "74 1A 05 04 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Enable the periodic message"
            sw.WriteLine(DwnFileData)
            DwnFileData = "74 1A 05 05 01"
            sw.WriteLine(DwnFileData)


        Catch ex As Exception
        End Try

        'cleanup
        If Not IsNothing(sw) Then
            ' Closing the writer flushes its buffered text into the stream and also closes the
            ' stream it wraps; until this runs, some or all of the lines may be missing from the
            ' file.
            sw.Close()
            sw = Nothing
        End If

        If Not IsNothing(fs) Then
            ' Closing fs again after the writer has closed it has no further effect; this branch
            ' matters when the FileStream opened but the StreamWriter was never created, which
            ' would otherwise leave the file handle open.
            fs.Close()
            fs = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Writes the same LIN layout as the method above for another channel pair, LIN3 as slave and
    ''' LIN2 as master. Every command line matches its counterpart there except for the third byte,
    ''' 0B in place of 07 and 0A in place of 05. Apart from that byte, the files differ only in
    ''' their empty lines.
    ''' </summary>
    Private Sub PeriodicSetup_NoDropPackets_LIN2M_LIN3S()
        Dim sw As IO.TextWriter = Nothing
        Dim fs As IO.Stream = Nothing
        Try
            ' Like the other scripts, this overwrites its own file, and writes nothing when the
            ' folder is missing, with the exception swallowed.
            fs = New IO.FileStream(Application.StartupPath & "\AVTdwnFiles\PeriodicSetup_NoDropPackets_LIN2M_LIN3S.dwn", IO.FileMode.Create, IO.FileAccess.Write)
            sw = New IO.StreamWriter(fs)
            Dim DwnFileData As String
            ' The slave heading is followed directly by its first entry, without the empty line
            ' the LIN0/LIN1 script puts there.
            DwnFileData = ";Set Up LIN3 as Slave"
            sw.WriteLine(DwnFileData)

            DwnFileData = ";Enable LIN operations 425"
            sw.WriteLine(DwnFileData)
            DwnFileData = "53 69 0B 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Select LIN Baud Rate 19200"
            sw.WriteLine(DwnFileData)
            DwnFileData = "53 50 0B 03"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Select LIN ChecksumType"
            sw.WriteLine(DwnFileData)
            DwnFileData = "53 5A 0B 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Set LIN Query for ID byte only"
            sw.WriteLine(DwnFileData)
            DwnFileData = "53 66 0B 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";SetRcvBufferTimeout"
            sw.WriteLine(DwnFileData)
            DwnFileData = "53 02 0B 03"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";GetLINPeriodicPacketToSend"
            sw.WriteLine(DwnFileData)
            ' The slot lines keep the sixth bytes 1F, 5E, DD, 9C and 5B and the stepped data of
            ' the LIN0/LIN1 script; only the third byte changes, to 0B.
            DwnFileData = "7D 18 0B 01 00 1F 17 F1 E1 D1 C1 B1 A1 91"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";GetLINPeriodicPacketToSend"
            sw.WriteLine(DwnFileData)
            DwnFileData = "7D 18 0B 02 00 5E 27 F2 E2 D2 C2 B2 A2 92"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";GetLINPeriodicPacketToSend"
            sw.WriteLine(DwnFileData)
            DwnFileData = "7D 18 0B 03 00 DD 37 F3 E3 D3 C3 B3 A3 93"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";GetLINPeriodicPacketToSend"
            sw.WriteLine(DwnFileData)
            DwnFileData = "7D 18 0B 04 00 9C 47 F4 E4 D4 C4 B4 A4 94"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";GetLINPeriodicPacketToSend"
            sw.WriteLine(DwnFileData)
            DwnFileData = "7D 18 0B 05 00 5B 57 F5 E5 D5 C5 B5 A5 95"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Enable the periodic message"
            sw.WriteLine(DwnFileData)
            DwnFileData = "74 1A 0B 01 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Enable the periodic message"
            sw.WriteLine(DwnFileData)
            DwnFileData = "74 1A 0B 02 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Enable the periodic message"
            sw.WriteLine(DwnFileData)
            DwnFileData = "74 1A 0B 03 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Enable the periodic message"
            sw.WriteLine(DwnFileData)
            DwnFileData = "74 1A 0B 04 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Enable the periodic message"
            sw.WriteLine(DwnFileData)
            DwnFileData = "74 1A 0B 05 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")


            ' This separator opens the master section with a double gap, as in the other LIN
            ' script.
            sw.WriteLine("")
            DwnFileData = ";Set Up LIN2 as Master"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Enable LIN operations 425"
            sw.WriteLine(DwnFileData)
            DwnFileData = "53 69 0A 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Select LIN Baud Rate 19230"
            sw.WriteLine(DwnFileData)
            DwnFileData = "53 50 0A 03"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Select LIN ChecksumType"
            sw.WriteLine(DwnFileData)
            DwnFileData = "53 5A 0A 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Set LIN Query for ID byte only"
            sw.WriteLine(DwnFileData)
            DwnFileData = "53 66 0A 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";SetRcvBufferTimeout"
            sw.WriteLine(DwnFileData)
            DwnFileData = "53 02 0A 03"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";GetLINPeriodicPacketToSend"
            sw.WriteLine(DwnFileData)
            ' Each master entry ends in the same byte as the slave slot with the matching fourth
            ' byte, so slot 01 ends in 1F here and carries 1F as its sixth byte in the slave
            ' section above.
            DwnFileData = "75 18 0A 01 01 1F"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";GetLINPeriodicPacketToSend"
            sw.WriteLine(DwnFileData)
            DwnFileData = "75 18 0A 02 01 5E"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";GetLINPeriodicPacketToSend"
            sw.WriteLine(DwnFileData)
            DwnFileData = "75 18 0A 03 01 DD"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";GetLINPeriodicPacketToSend"
            sw.WriteLine(DwnFileData)
            DwnFileData = "75 18 0A 04 01 9C"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";GetLINPeriodicPacketToSend"
            sw.WriteLine(DwnFileData)
            DwnFileData = "75 18 0A 05 01 5B"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Set Periodic message interval count"
            sw.WriteLine(DwnFileData)
            ' The intervals are the same 00 32 as in the other LIN script and are set for all five
            ' slots before any master slot is enabled.
            DwnFileData = "75 1B 0A 01 00 32"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Set Periodic message interval count"
            sw.WriteLine(DwnFileData)
            DwnFileData = "75 1B 0A 02 00 32"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Set Periodic message interval count"
            sw.WriteLine(DwnFileData)
            DwnFileData = "75 1B 0A 03 00 32"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Set Periodic message interval count"
            sw.WriteLine(DwnFileData)
            DwnFileData = "75 1B 0A 04 00 32"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Set Periodic message interval count"
            sw.WriteLine(DwnFileData)
            DwnFileData = "75 1B 0A 05 00 32"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Enable the periodic message"
            sw.WriteLine(DwnFileData)
            DwnFileData = "74 1A 0A 01 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Enable the periodic message"
            sw.WriteLine(DwnFileData)
            DwnFileData = "74 1A 0A 02 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Enable the periodic message"
            sw.WriteLine(DwnFileData)
            DwnFileData = "74 1A 0A 03 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Enable the periodic message"
            sw.WriteLine(DwnFileData)
            DwnFileData = "74 1A 0A 04 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Enable the periodic message"
            sw.WriteLine(DwnFileData)
            DwnFileData = "74 1A 0A 05 01"
            sw.WriteLine(DwnFileData)
            ' Unlike the LIN0/LIN1 script, this file ends with an empty line after the last enable
            ' entry.
            sw.WriteLine("")


        Catch ex As Exception
        End Try

        'cleanup
        If Not IsNothing(sw) Then
            ' Closing the writer flushes the buffered lines into the stream and closes that stream
            ' as well.
            sw.Close()
            sw = Nothing
        End If

        If Not IsNothing(fs) Then
            ' This only does real work when the stream opened but the writer was never created.
            fs.Close()
            fs = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Writes a classical CAN example in which CAN2 and CAN3 each get a baud setting, an ID and
    ''' mask filter on one receive object, and normal operation, and then exchange one frame in each
    ''' direction. Both channels are fully configured before either send line, so the file sets each
    ''' receiver's filter before the frame meant for it.
    ''' </summary>
    Private Sub CAN3ClassicalCANCommunicationsExample()
        Dim sw As IO.TextWriter = Nothing
        Dim fs As IO.Stream = Nothing
        Try
            ' This file is replaced whenever the method runs, and is not written at all when the
            ' AVTdwnFiles folder is missing.
            fs = New IO.FileStream(Application.StartupPath & "\AVTdwnFiles\CAN3ClassicalCANCommunicationsExample.dwn", IO.FileMode.Create, IO.FileAccess.Write)
            sw = New IO.StreamWriter(fs)
            Dim DwnFileData As String

            DwnFileData = ";GARVIDEX-425 User's Manual Example"
            sw.WriteLine(DwnFileData)

            DwnFileData = ";CAN3 - Classical CAN Communications Example"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Notes:"
            sw.WriteLine(DwnFileData)
            ' The ranges in these note lines follow from the ID and mask lines below: with a 07 F0
            ' mask the low four bits of the ID are ignored, so an ID of 0x780 accepts 0x780
            ' through 0x78F.
            DwnFileData = ";Set up CAN2, use object $A for receive on ID range 0x780-0x78F, object #5 for transmit."
            sw.WriteLine(DwnFileData)
            DwnFileData = ";Set up CAN3, use object $A for receive on ID range 0x7E0-0x7EF, object #5 for transmit."
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Reset GARVIDEX"
            sw.WriteLine(DwnFileData)
            ' The reset is the first command in the file, so every channel setting after it is
            ' applied after the reset and not before it.
            DwnFileData = "F1 A5"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";set CAN2 to 1 Mbaud"
            sw.WriteLine(DwnFileData)
            ' Within each channel block, normal operation is enabled last, after the baud, ID,
            ' mask and receive-object lines.
            DwnFileData = "73 0A 02 01"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";set CAN2 IDA = 07 80"
            sw.WriteLine(DwnFileData)
            DwnFileData = "75 2A 02 0A 07 80"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";set CAN2 maskA low order 4-bits are don’t care."
            sw.WriteLine(DwnFileData)
            ' With ID 07 80 and mask 07 F0, an incoming ID matches when its bits under the mask
            ' equal the ID's: 0x785 AND 0x7F0 gives 0x780, a match, while 0x790 AND 0x7F0 gives
            ' 0x790, no match.
            DwnFileData = "75 2C 02 0A 07 F0"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";enable object $A for receive"
            sw.WriteLine(DwnFileData)
            DwnFileData = "74 04 02 0A 01"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";enable CAN2 for normal operations"
            sw.WriteLine(DwnFileData)
            DwnFileData = "73 11 02 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";set CAN3 to 1 Mbaud"
            sw.WriteLine(DwnFileData)
            DwnFileData = "73 0A 03 01"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";set CAN3 IDA = 07 E0"
            sw.WriteLine(DwnFileData)
            ' The CAN3 block repeats the CAN2 block with 03 as its third byte; with ID 07 E0 the
            ' same 07 F0 mask gives the 0x7E0-0x7EF range that the notes state.
            DwnFileData = "75 2A 03 0A 07 E0"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";set CAN3 maskA low order 4-bits are don’t care."
            sw.WriteLine(DwnFileData)
            DwnFileData = "75 2C 03 0A 07 F0"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";enable object $A for receive"
            sw.WriteLine(DwnFileData)
            DwnFileData = "74 04 03 0A 01"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";enable CAN3 for normal operations"
            sw.WriteLine(DwnFileData)
            DwnFileData = "73 11 03 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";send a message with 5 bytes in the data field from CAN2 to CAN3 on ID = 07 E1 using object #5."
            sw.WriteLine(DwnFileData)
            ' This frame goes out on 07 E1, inside CAN3's 0x7E0-0x7EF filter, and the next one on
            ' 07 85, inside CAN2's 0x780-0x78F filter. If an ID or a filter is changed, the other
            ' has to follow, or the frame falls outside the receiving range.
            DwnFileData = "09 02 05 07 E1 04 11 22 33 44"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";send a message with 5 bytes in the data field from CAN3 to CAN2 on ID = 07 85 using object #5."
            sw.WriteLine(DwnFileData)
            ' Differs from the send line above only in its second byte, 03 instead of 02, and in
            ' the ID bytes.
            DwnFileData = "09 03 05 07 85 04 11 22 33 44"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

        Catch ex As Exception
        End Try

        'cleanup
        If Not IsNothing(sw) Then
            sw.Close()
            sw = Nothing
        End If

        If Not IsNothing(fs) Then
            fs.Close()
            fs = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Writes the CAN-FD version of the CAN2/CAN3 example. Each channel's baud line is a 74 0A
    ''' command, which the comment lines describe as 500 Kbaud and 2 Mbaud, and each frame carries
    ''' twelve data bytes instead of four.
    ''' </summary>
    Private Sub CANFDCommunicationsExample()
        Dim sw As IO.TextWriter = Nothing
        Dim fs As IO.Stream = Nothing
        Try
            ' As with the other scripts, this file is overwritten on each run, and no file is
            ' written when the folder is missing.
            fs = New IO.FileStream(Application.StartupPath & "\AVTdwnFiles\CANFDCommunicationsExample.dwn", IO.FileMode.Create, IO.FileAccess.Write)
            sw = New IO.StreamWriter(fs)
            Dim DwnFileData As String

            DwnFileData = ";GARVIDEX-425 User's Manual Example"
            sw.WriteLine(DwnFileData)

            DwnFileData = ";CAN-FD Communications Example"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Notes:"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";Set up CAN2, use object $A for receive on ID range 0x780-0x78F, object #0 for transmit."
            sw.WriteLine(DwnFileData)
            DwnFileData = ";Set up CAN3, use object $A for receive on ID range 0x7E0-0x7EF, object #0 for transmit."
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Reset GARVIDEX"
            sw.WriteLine(DwnFileData)
            DwnFileData = "F1 A5"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";set CAN2 to 500 Kbaud and 2 Mbaud"
            sw.WriteLine(DwnFileData)
            ' This line takes the place of the single 73 0A baud line of the classical example;
            ' the rest of each channel block (ID, mask, receive object and normal operation) is
            ' byte-for-byte the same as there.
            DwnFileData = "74 0A 02 02 0C"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";set CAN2 IDA = 07 80"
            sw.WriteLine(DwnFileData)
            DwnFileData = "75 2A 02 0A 07 80"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";set CAN2 maskA low order 4-bits are don’t care."
            sw.WriteLine(DwnFileData)
            DwnFileData = "75 2C 02 0A 07 F0"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";enable object $A for receive"
            sw.WriteLine(DwnFileData)
            DwnFileData = "74 04 02 0A 01"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";enable CAN2 for normal operations"
            sw.WriteLine(DwnFileData)
            DwnFileData = "73 11 02 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";set CAN3 to 500 Kbaud and 2 Mbaud"
            sw.WriteLine(DwnFileData)
            ' The CAN3 baud line differs from the CAN2 one only in its third byte, 03.
            DwnFileData = "74 0A 03 02 0C"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";set CAN3 IDA = 07 E0"
            sw.WriteLine(DwnFileData)
            DwnFileData = "75 2A 03 0A 07 E0"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";set CAN3 maskA low order 4-bits are don’t care."
            sw.WriteLine(DwnFileData)
            DwnFileData = "75 2C 03 0A 07 F0"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";enable object $A for receive"
            sw.WriteLine(DwnFileData)
            DwnFileData = "74 04 03 0A 01"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";enable CAN3 for normal operations"
            sw.WriteLine(DwnFileData)
            DwnFileData = "73 11 03 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";send a message with 12 bytes in the data field from CAN2 to CAN3 on ID = 07 E1 using object #0."
            sw.WriteLine(DwnFileData)
            ' The twelve data bytes run 01 to 0C. The routing matches the classical example: 07 E1
            ' falls in CAN3's 0x7E0-0x7EF filter, and 07 85 below falls in CAN2's 0x780-0x78F
            ' filter.
            DwnFileData = "11 10 02 30 07 E1 01 02 03 04 05 06 07 08 09 0A 0B 0C"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";send a message with 12 bytes in the data field from CAN3 to CAN2 on ID = 07 85 using object #0."
            sw.WriteLine(DwnFileData)
            ' Differs from the send line above only in its third byte, 03 instead of 02, and in
            ' the ID bytes.
            DwnFileData = "11 10 03 30 07 85 01 02 03 04 05 06 07 08 09 0A 0B 0C"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

        Catch ex As Exception
        End Try

        'cleanup
        If Not IsNothing(sw) Then
            sw.Close()
            sw = Nothing
        End If

        If Not IsNothing(fs) Then
            fs.Close()
            fs = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Writes the CAN0/CAN1 version of the communications example. Unlike the CAN2/CAN3 scripts, it
    ''' receives on object #0, and each channel also gets a transmit enable for object #5, written
    ''' before normal operation is switched on.
    ''' </summary>
    Private Sub CommunicationsExample()
        Dim sw As IO.TextWriter = Nothing
        Dim fs As IO.Stream = Nothing
        Try
            ' The output file is replaced on each run, and nothing is written when the folder is
            ' missing.
            fs = New IO.FileStream(Application.StartupPath & "\AVTdwnFiles\CommunicationsExample.dwn", IO.FileMode.Create, IO.FileAccess.Write)
            sw = New IO.StreamWriter(fs)
            Dim DwnFileData As String

            DwnFileData = ";GARVIDEX-425 User's Manual Example"
            sw.WriteLine(DwnFileData)

            DwnFileData = ";Communications Example"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Notes:"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";Set up CAN0, use object #0 for receive on ID range 0x780-0x78F, object #5 for transmit."
            sw.WriteLine(DwnFileData)
            DwnFileData = ";Set up CAN1, use object #0 for receive on ID range 0x7E0-0x7EF, object #5 for transmit."
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Reset GARVIDEX"
            sw.WriteLine(DwnFileData)
            DwnFileData = "F1 A5"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Select CAN0 Baud Rate"
            sw.WriteLine(DwnFileData)
            DwnFileData = "73 0A 00 02"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";set CAN0 ID0 = 07 80"
            sw.WriteLine(DwnFileData)
            ' The fourth byte of the ID and mask lines is 00 here, for object #0, where the
            ' CAN2/CAN3 scripts, whose notes name object $A, use 0A.
            DwnFileData = "75 2A 00 00 07 80"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";set CAN0 mask0 low order 4-bits are don’t care."
            sw.WriteLine(DwnFileData)
            DwnFileData = "75 2C 00 00 07 F0"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";enable CAN0 object #0 for receive"
            sw.WriteLine(DwnFileData)
            DwnFileData = "74 04 00 00 01"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";enable CAN0 object #5 for transmit"
            sw.WriteLine(DwnFileData)
            ' The receive and transmit enables use the same command bytes and differ only in their
            ' last byte, 01 and 02, as the comment lines label them.
            DwnFileData = "74 04 00 05 02"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";enable CAN0 for normal operations"
            sw.WriteLine(DwnFileData)
            DwnFileData = "73 11 00 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Select CAN1 Baud Rate"
            sw.WriteLine(DwnFileData)
            DwnFileData = "73 0A 01 02"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";set CAN1 ID0 = 07 E0"
            sw.WriteLine(DwnFileData)
            ' The CAN1 block mirrors the CAN0 block with 01 as its third byte, and its ID of 07 E0
            ' gives the 0x7E0-0x7EF range that the notes state.
            DwnFileData = "75 2A 01 00 07 E0"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";set CAN1 mask0 low order 4-bits are don’t care."
            sw.WriteLine(DwnFileData)
            DwnFileData = "75 2C 01 00 07 F0"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";enable CAN1 object #0 for receive"
            sw.WriteLine(DwnFileData)
            DwnFileData = "74 04 01 00 01"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";enable CAN1 object #5 for transmit"
            sw.WriteLine(DwnFileData)
            DwnFileData = "74 04 01 05 02"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";enable CAN1 for normal operations"
            sw.WriteLine(DwnFileData)
            DwnFileData = "73 11 01 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";send a message with 5 bytes in the data field from CAN0 to CAN1 on ID = 07 E1 using object #5."
            sw.WriteLine(DwnFileData)
            ' The frames follow the same ID routing as the other communications scripts: 07 E1
            ' falls in CAN1's 0x7E0-0x7EF filter, and 07 85 below falls in CAN0's 0x780-0x78F
            ' filter. The second byte follows the sending channel named in each comment line, 00
            ' for CAN0 here and 01 below.
            DwnFileData = "09 00 05 07 E1 04 11 22 33 44"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";send a message with 5 bytes in the data field from CAN1 to CAN0 on ID = 07 85 using object #5."
            sw.WriteLine(DwnFileData)
            DwnFileData = "09 01 05 07 85 04 11 22 33 44"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

        Catch ex As Exception
        End Try

        'cleanup
        If Not IsNothing(sw) Then
            sw.Close()
            sw = Nothing
        End If

        If Not IsNothing(fs) Then
            fs.Close()
            fs = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Writes a script that sets CAN1 up to receive, brings up CAN0, then defines one periodic
    ''' message on CAN0 and adds a rolling counter and a CRC, which the comment lines assign to
    ''' channel 0 and periodic message 0. The message is created, timed and enabled before the
    ''' counter and CRC lines in the file.
    ''' </summary>
    Private Sub CRCSetup_CAN0_SAEJ1850()
        Dim sw As IO.TextWriter = Nothing
        Dim fs As IO.Stream = Nothing
        Try
            ' This file is overwritten on each run, and is not written when the folder is missing.
            fs = New IO.FileStream(Application.StartupPath & "\AVTdwnFiles\CRCSetup_CAN0_SAEJ1850.dwn", IO.FileMode.Create, IO.FileAccess.Write)
            sw = New IO.StreamWriter(fs)
            Dim DwnFileData As String

            DwnFileData = ";GARVIDEX-425 User's Manual Example"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";CRCSetup_CAN0_SAEJ1850"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Notes:"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";Type: SAE J1850, Byte Idx: 7, Byte Count: 7"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";Channel 0, Message 0"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Reset GARVIDEX"
            sw.WriteLine(DwnFileData)
            DwnFileData = "F1 A5"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Set CAN1 baud rate to 500 kbps"
            sw.WriteLine(DwnFileData)
            DwnFileData = "73 0A 01 02"
            sw.WriteLine(DwnFileData)

            DwnFileData = ";set CAN1 ID0 = 07 FF"
            sw.WriteLine(DwnFileData)
            ' CAN1 gets ID 07 FF and mask 00 00 on object #0 and is then put into normal
            ' operation; it is the only channel in this script given a receive object.
            DwnFileData = "75 2A 01 00 07 FF"
            sw.WriteLine(DwnFileData)

            DwnFileData = ";set CAN1 mask0 low order 4-bits are don’t care."
            sw.WriteLine(DwnFileData)
            DwnFileData = "75 2C 01 00 00 00"
            sw.WriteLine(DwnFileData)

            DwnFileData = ";enable CAN1 object #0 for receive"
            sw.WriteLine(DwnFileData)
            DwnFileData = "74 04 01 00 01"
            sw.WriteLine(DwnFileData)

            DwnFileData = ";enable CAN1 for normal operations"
            sw.WriteLine(DwnFileData)
            DwnFileData = "73 11 01 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Set CAN0 baud rate to 500 kbps"
            sw.WriteLine(DwnFileData)
            ' CAN0 gets only a baud rate and normal operation, with no receive filter; in this
            ' script it sends the periodic message.
            DwnFileData = "73 0A 00 02"
            sw.WriteLine(DwnFileData)

            DwnFileData = ";Enable CAN0 for normal operations"
            sw.WriteLine(DwnFileData)
            DwnFileData = "73 11 00 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";First Create Periodic Message"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";Normal CAN Ch0 Msg 0 11bit"
            sw.WriteLine(DwnFileData)
            DwnFileData = "7D 18 00 00 00 CA 01 01 33 44 55 66 77 88"
            sw.WriteLine(DwnFileData)

            DwnFileData = ";Ch0 Msg0 Periodic Interval 50 ms"
            sw.WriteLine(DwnFileData)
            ' The final byte, 32 hex, is 50 decimal, which matches the 50 ms interval named on the
            ' comment line above.
            DwnFileData = "75 1B 00 00 00 32"
            sw.WriteLine(DwnFileData)

            DwnFileData = ";Ch0 Enable Msg0"
            sw.WriteLine(DwnFileData)
            ' The message is enabled before the counter and CRC entries are written, so in the
            ' order of the file it is already running when those entries come.
            DwnFileData = "74 1A 00 00 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Set up Rolling Counter on channel 0, PM 0"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";Field Parameters:"
            sw.WriteLine(DwnFileData)
            ' The counter entries all carry 40 as their second byte, and their third byte steps
            ' from 00 to 04 through field parameters, value, increment, maximum and enable.
            DwnFileData = "77 40 00 00 00 04 04 00"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";Value:"
            sw.WriteLine(DwnFileData)
            DwnFileData = "78 40 01 00 00 00 00 00 00"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";Increment:"
            sw.WriteLine(DwnFileData)
            DwnFileData = "78 40 02 00 00 00 00 00 01"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";Maximum:"
            sw.WriteLine(DwnFileData)
            ' Taken with the value and increment lines above, the field counts from 0 in steps of
            ' 1 up to the maximum 0F, which is 15 decimal.
            DwnFileData = "78 40 03 00 00 00 00 00 0F"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";Enable:"
            sw.WriteLine(DwnFileData)
            DwnFileData = "75 40 04 00 00 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")

            DwnFileData = ";Set up CRC on channel 0, PM 0"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";Settings:"
            sw.WriteLine(DwnFileData)
            ' The CRC lines carry 41 where the counter lines carry 40, and their third byte again
            ' steps, 00 for the settings and 01 for the enable.
            DwnFileData = "77 41 00 00 00 00 07 07"
            sw.WriteLine(DwnFileData)
            DwnFileData = ";Enable:"
            sw.WriteLine(DwnFileData)
            DwnFileData = "75 41 01 00 00 01"
            sw.WriteLine(DwnFileData)
            sw.WriteLine("")


        Catch ex As Exception
        End Try

        'cleanup
        If Not IsNothing(sw) Then
            ' Closing the writer flushes the buffered lines into the stream and closes that
            ' stream; fs is closed below for the case where the writer was never created.
            sw.Close()
            sw = Nothing
        End If

        If Not IsNothing(fs) Then
            fs.Close()
            fs = Nothing
        End If
    End Sub

End Class
