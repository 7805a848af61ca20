' Builds example command scripts for the device as text files. Each of the six private methods
' creates or overwrites one .dwn file in the AVTdwnFiles folder under the application's startup
' folder, then writes a fixed sequence of lines into it. Lines starting with a semicolon are
' annotation text, the other non-blank lines are space-separated hexadecimal command bytes, and
' blank lines split the script into blocks. The methods share no fields and need no call order.
' Every one opens a FileStream, wraps it in a StreamWriter, writes inside a Try whose Catch
' discards any exception, and then closes the writer before the stream.
Imports System.IO

Partial Class GARVIDEXControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Writes a two-channel LIN script. The block with channel byte 07 is written first and the
    ''' block with 05 second. Each block gets the same five 53-prefixed setup lines in the same
    ''' order. Channel 07 then gets a periodic message, a rolling counter and a CRC, while channel
    ''' 05 gets a periodic message with an interval count. Nothing is returned, so success shows
    ''' only as the file existing with its full content.
    ''' </summary>
    Private Sub CRCSetup_SAEJ1850_LIN0M_LIN1S()
        ' Declared outside the Try and set to Nothing so the clean-up after the Try can tell
        ' whether each constructor call succeeded.
        Dim objTW As System.IO.TextWriter = Nothing
        Dim objStream As Stream = Nothing

        ' Any exception raised while opening the file or writing a line is caught and discarded,
        ' so the caller gets no signal. Lines written before the failure stay in the writer's
        ' buffer, and the close steps after the Try still run.
        Try

            ' FileMode.Create replaces any existing file of this name, so each run rewrites the
            ' script from scratch. FileStream does not create folders, so if AVTdwnFiles is
            ' missing this throws, the Catch swallows it, both variables stay Nothing and no file
            ' is produced.
            objStream = New FileStream(Application.StartupPath & "\" & "AVTdwnFiles\CRCSetup_SAEJ1850_LIN0M_LIN1S.dwn", FileMode.Create, FileAccess.Write)

            ' A StreamWriter built on a Stream encodes UTF-8 without a byte-order mark. Text is
            ' buffered and reaches the file only when the writer is flushed or closed.
            objTW = New StreamWriter(objStream)

            ' One reused string: each line is assigned and then written at once, so the order of
            ' assignments below is exactly the order of lines in the file.
            Dim sLine As String

            sLine = ";GARVIDEX-425 User's Manual Example"
            objTW.WriteLine(sLine)
            sLine = ";CRCSetup_SAEJ1850_LIN0M_LIN1S"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";Notes:"
            objTW.WriteLine(sLine)
            sLine = ";19200 baud, LIN0 as Master, LIN1 as Slave"
            objTW.WriteLine(sLine)
            sLine = ";Type: SAE J1850, Byte Idx: 7, Byte Count: 7"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";Reset GARVIDEX"
            objTW.WriteLine(sLine)
            ' Written before any configuration block, so every setup line in the script comes
            ' after the reset line.
            sLine = "F1 A5"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";Set up LIN1 as Slave"
            objTW.WriteLine(sLine)

            sLine = ";Enable LIN operations 425"
            objTW.WriteLine(sLine)
            ' The slave and master blocks use the same five commands in the same order and differ
            ' only in the third byte: 07 here, 05 in the master block.
            sLine = "53 69 07 01"
            objTW.WriteLine(sLine)

            sLine = ";Select LIN Baud Rate 19200"
            objTW.WriteLine(sLine)
            sLine = "53 50 07 03"
            objTW.WriteLine(sLine)

            sLine = ";Select LIN ChecksumType"
            objTW.WriteLine(sLine)
            sLine = "53 5A 07 01"
            objTW.WriteLine(sLine)

            sLine = ";Set LIN Query for ID byte only"
            objTW.WriteLine(sLine)
            sLine = "53 66 07 01"
            objTW.WriteLine(sLine)

            sLine = ";SetRcvBufferTimeout"
            objTW.WriteLine(sLine)
            sLine = "53 02 07 03"
            objTW.WriteLine(sLine)

            sLine = ";GetLINPeriodicPacketToSend"
            objTW.WriteLine(sLine)
            ' The slave's packet line carries eight more bytes after 1F than the master's line
            ' further down, and its fifth byte is 00 where the master's is 01.
            sLine = "7D 18 07 01 00 1F 15 F1 E1 D1 C1 B1 A1 91"
            objTW.WriteLine(sLine)

            sLine = ";Enable the periodic message"
            objTW.WriteLine(sLine)
            sLine = "74 1A 07 01 01"
            objTW.WriteLine(sLine)

            sLine = ";Set up Rolling Counter"
            objTW.WriteLine(sLine)
            sLine = ";Field Parameters:"
            objTW.WriteLine(sLine)
            ' The rolling-counter block is five lines that all have 40 as the second byte. Their
            ' third byte steps through 00, 01, 02, 03 and 04 in the same order as the Field
            ' Parameters, Value, Increment, Maximum and Enable labels, so the enable line comes
            ' after all its parameters.
            sLine = "77 40 00 07 01 04 06 00"
            objTW.WriteLine(sLine)
            sLine = ";Value:"
            objTW.WriteLine(sLine)
            ' Per the labels, value, increment and maximum each take four bytes: start 0, step 1
            ' and maximum $0F, which is 15.
            sLine = "78 40 01 07 01 00 00 00 00"
            objTW.WriteLine(sLine)
            sLine = ";Increment:"
            objTW.WriteLine(sLine)
            sLine = "78 40 02 07 01 00 00 00 01"
            objTW.WriteLine(sLine)
            sLine = ";Maximum:"
            objTW.WriteLine(sLine)
            sLine = "78 40 03 07 01 00 00 00 0F"
            objTW.WriteLine(sLine)
            sLine = ";Enable:"
            objTW.WriteLine(sLine)
            sLine = "75 40 04 07 01 01"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";Set up CRC"
            objTW.WriteLine(sLine)
            sLine = ";Settings:"
            objTW.WriteLine(sLine)
            ' The CRC block uses 41 where the counter uses 40, with the same order: the 00
            ' settings line first, then the 01 enable line.
            sLine = "77 41 00 07 01 00 07 07"
            objTW.WriteLine(sLine)
            sLine = ";Enable:"
            objTW.WriteLine(sLine)
            sLine = "75 41 01 07 01 01"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";Set up LIN0 as Master"
            objTW.WriteLine(sLine)

            sLine = ";Enable LIN operations 425"
            objTW.WriteLine(sLine)
            ' The master block begins here and repeats the slave's five setup commands with 05 as
            ' the third byte.
            sLine = "53 69 05 01"
            objTW.WriteLine(sLine)

            sLine = ";Select LIN Baud Rate 19230"
            objTW.WriteLine(sLine)
            sLine = "53 50 05 03"
            objTW.WriteLine(sLine)

            sLine = ";Select LIN ChecksumType"
            objTW.WriteLine(sLine)
            sLine = "53 5A 05 01"
            objTW.WriteLine(sLine)

            sLine = ";Set LIN Query for ID byte only"
            objTW.WriteLine(sLine)
            sLine = "53 66 05 01"
            objTW.WriteLine(sLine)

            sLine = ";SetRcvBufferTimeout"
            objTW.WriteLine(sLine)
            sLine = "53 02 05 03"
            objTW.WriteLine(sLine)

            sLine = ";GetLINPeriodicPacketToSend"
            objTW.WriteLine(sLine)
            ' The master's packet line is six bytes long and ends at 1F.
            sLine = "75 18 05 01 01 1F"
            objTW.WriteLine(sLine)

            sLine = ";Set Periodic message interval count"
            objTW.WriteLine(sLine)
            ' Only the master block sets an interval count. It comes before the enable line, the
            ' same set-then-enable order used for the counter and the CRC.
            sLine = "75 1B 05 01 00 32"
            objTW.WriteLine(sLine)

            sLine = ";Enable the periodic message"
            objTW.WriteLine(sLine)
            sLine = "74 1A 05 01 01"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

        Catch ex As Exception

        End Try

        ' Closing the writer first pushes its buffered lines into the stream. If the stream were
        ' closed first, the writer's flush would hit a closed stream and the buffered text would
        ' not reach the file.
        If IsNothing(objTW) = False Then
            objTW.Close()
        End If
        ' The writer's Close already closes the stream it wraps, so this second Close has no
        ' further effect then. It matters when the FileStream opened but the StreamWriter
        ' constructor never ran.
        If IsNothing(objStream) = False Then
            objStream.Close()
        End If

    End Sub
    ''' <summary>
    ''' Writes a single-channel CAN script that sets the baud line, then gives object 04 an ID and a
    ''' mask, sets its mode and enables channel 00. It uses the same file, Try and close pattern as
    ''' the method above.
    ''' </summary>
    Private Sub IDAndMaskExample()
        Dim objTW As System.IO.TextWriter = Nothing
        Dim objStream As Stream = Nothing

        Try

            objStream = New FileStream(Application.StartupPath & "\" & "AVTdwnFiles\IDAndMaskExample.dwn", FileMode.Create, FileAccess.Write)

            objTW = New StreamWriter(objStream)

            Dim sLine As String

            sLine = ";GARVIDEX-425 User's Manual Example"
            objTW.WriteLine(sLine)
            sLine = ";ID/Mask Example"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";Notes:"
            objTW.WriteLine(sLine)
            sLine = ";Channel CAN0.  Use object $04.  Desired message is a 29-bit ID = 12 34 56 78, all bits are 'must match'.  "
            objTW.WriteLine(sLine)
            sLine = ";RTR bit is 0  (do not receive RTR frames)."
            objTW.WriteLine(sLine)
            sLine = ";Only network messages with a 29-bit ID = 12 34 56 78 and RTR = 0 will be received."
            objTW.WriteLine(sLine)

            objTW.WriteLine("")

            sLine = ";Reset GARVIDEX"
            objTW.WriteLine(sLine)
            sLine = "F1 A5"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";Select CAN Baud Rate"
            objTW.WriteLine(sLine)
            sLine = "73 0A 00 02"
            objTW.WriteLine(sLine)

            sLine = ";set CAN0 object # 4 ID"
            objTW.WriteLine(sLine)
            ' The four ID bytes form $12345678, which is below $1FFFFFFF and so fits in the 29-bit
            ' ID width the notes name.
            sLine = "77 2A 00 04 12 34 56 78"
            objTW.WriteLine(sLine)

            sLine = ";set CAN0 mask # 4"
            objTW.WriteLine(sLine)
            ' $1FFFFFFF is 29 one-bits, the full width of a 29-bit ID. This is how "all bits must
            ' match" from the notes appears in the mask.
            sLine = "77 2C 00 04 1F FF FF FF"
            objTW.WriteLine(sLine)

            sLine = ";Select GARVIDEX423 Buffer Rcv 29Bit Operation"
            objTW.WriteLine(sLine)
            ' This line carries the same channel 00 and object 04 bytes as the ID and mask lines
            ' written before it.
            sLine = "74 04 00 04 01"
            objTW.WriteLine(sLine)

            sLine = ";Select Normal Operation"
            objTW.WriteLine(sLine)
            ' Written last, after the object lines. The ISO methods below also end each channel
            ' block with a 73 11 line.
            sLine = "73 11 00 01"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

        Catch ex As Exception

        End Try

        If IsNothing(objTW) = False Then
            objTW.Close()
        End If
        If IsNothing(objStream) = False Then
            objStream.Close()
        End If

    End Sub
    ''' <summary>
    ''' Writes a two-channel classical CAN script in which channels 00 and 01 get mirrored objects,
    ''' so that one side's transmit ID is the other side's receive ID. Two example message lines are
    ''' added after both channels are enabled.
    ''' </summary>
    Private Sub ISO15765InitializationExample()
        Dim objTW As System.IO.TextWriter = Nothing
        Dim objStream As Stream = Nothing

        Try

            objStream = New FileStream(Application.StartupPath & "\" & "AVTdwnFiles\ISO15765InitializationExample.dwn", FileMode.Create, FileAccess.Write)

            objTW = New StreamWriter(objStream)

            Dim sLine As String

            sLine = ";GARVIDEX-425 User's Manual Example"
            objTW.WriteLine(sLine)
            sLine = ";ISO15765 Initialization Example"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";Notes:"
            objTW.WriteLine(sLine)
            sLine = ";Transmit CAN frames at ID = $246."
            objTW.WriteLine(sLine)
            sLine = ";Receive CAN frames at ID = $357."
            objTW.WriteLine(sLine)
            sLine = ";Address Extension (AE) is NOT being used."
            objTW.WriteLine(sLine)
            sLine = ";All CAN frames are to be padded with $FF."
            objTW.WriteLine(sLine)
            sLine = ";The CAN baud rate will be 500 Kbaud."
            objTW.WriteLine(sLine)
            sLine = ";CAN0 object #2 to transmit and object #3 to receive."
            objTW.WriteLine(sLine)
            sLine = ";CAN1 to simulate the 'Module Under Test' by swapping the transmit and receive IDs"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";Reset the GARVIDEX"
            objTW.WriteLine(sLine)
            sLine = "F1 A5"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";Setup CAN0 as the 'Test Equipment'"
            objTW.WriteLine(sLine)

            sLine = ";Set CAN0 to 500 Kbaud."
            objTW.WriteLine(sLine)
            sLine = "73 0A 00 02"
            objTW.WriteLine(sLine)

            sLine = ";Object #2 ID = $246."
            objTW.WriteLine(sLine)
            ' Bytes 00 and 02 match the channel and object in the annotation, and the last two
            ' bytes, 02 46, carry the ID $246.
            sLine = "75 2A 00 02 02 46"
            objTW.WriteLine(sLine)

            sLine = ";Enable object #2 for transmit."
            objTW.WriteLine(sLine)
            sLine = "74 04 00 02 02"
            objTW.WriteLine(sLine)

            sLine = ";Object #3 ID = $357."
            objTW.WriteLine(sLine)
            sLine = "75 2A 00 03 03 57"
            objTW.WriteLine(sLine)

            sLine = ";Object #3 acceptance mask, all bits must match."
            objTW.WriteLine(sLine)
            ' $07FF is eleven one-bits, the width of a standard 11-bit CAN ID, so this object
            ' matches $357 exactly. Both $246 and $357 fit under $7FF.
            sLine = "75 2C 00 03 07 FF"
            objTW.WriteLine(sLine)

            sLine = ";Enable object #3 for receive."
            objTW.WriteLine(sLine)
            sLine = "74 04 00 03 01"
            objTW.WriteLine(sLine)

            sLine = ";Pair objects #2 and #3.  ‘AE’ is disabled. Order of the objects is not important."
            objTW.WriteLine(sLine)
            ' Written only after both objects 02 and 03 have their ID and direction lines.
            sLine = "74 28 00 02 03"
            objTW.WriteLine(sLine)

            sLine = ";Enable padding for the transmit object.  Pad byte = FF."
            objTW.WriteLine(sLine)
            ' Padding is set on object 02, the transmit object, and not on receive object 03.
            sLine = "75 27 00 02 01 FF"
            objTW.WriteLine(sLine)

            sLine = ";Enable CAN0 for operations."
            objTW.WriteLine(sLine)
            ' Closes the CAN0 block: every line for channel 00 is written before this enable line.
            sLine = "73 11 00 01"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";Setup CAN1 as the 'Module Under Test'"
            objTW.WriteLine(sLine)

            sLine = ";Set CAN1 to 500 Kbaud."
            objTW.WriteLine(sLine)
            ' The CAN1 block repeats the CAN0 block line for line, with 01 as the third byte, the
            ' two IDs swapped and a different receive mask.
            sLine = "73 0A 01 02"
            objTW.WriteLine(sLine)

            sLine = ";Object #2 ID = $357."
            objTW.WriteLine(sLine)
            ' $357 is CAN0's receive ID, so this transmit object feeds CAN0's receive object.
            ' Object 03 below likewise takes CAN0's transmit ID, $246.
            sLine = "75 2A 01 02 03 57"
            objTW.WriteLine(sLine)

            sLine = ";Enable object #2 for transmit."
            objTW.WriteLine(sLine)
            sLine = "74 04 01 02 02"
            objTW.WriteLine(sLine)

            sLine = ";Object #3 ID = $246."
            objTW.WriteLine(sLine)
            sLine = "75 2A 01 03 02 46"
            objTW.WriteLine(sLine)

            sLine = ";Object #3 acceptance mask, all bits don't care."
            objTW.WriteLine(sLine)
            ' Unlike CAN0's 07 FF, a zero mask leaves every ID bit "don't care", so this side's
            ' receive filter is looser than the test side's.
            sLine = "75 2C 01 03 00 00"
            objTW.WriteLine(sLine)

            sLine = ";Enable object #3 for receive."
            objTW.WriteLine(sLine)
            sLine = "74 04 01 03 01"
            objTW.WriteLine(sLine)

            sLine = ";Pair objects #2 and #3.  ‘AE’ is disabled."
            objTW.WriteLine(sLine)
            sLine = "74 28 01 02 03"
            objTW.WriteLine(sLine)

            sLine = ";Enable padding for the transmit object.  Pad byte = FF."
            objTW.WriteLine(sLine)
            sLine = "75 27 01 02 01 FF"
            objTW.WriteLine(sLine)

            sLine = ";Enable CAN1 for operations."
            objTW.WriteLine(sLine)
            sLine = "73 11 01 01"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";Send example transmit command from 'Test Equipment'"
            objTW.WriteLine(sLine)
            ' Example traffic is written only after both channel blocks have ended with their
            ' enable lines. The bytes 02 46 match CAN0's transmit ID, $246.
            sLine = "08 00 02 02 46 A1 A2 A3 A4"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";Send example response from 'Module Under Test'"
            objTW.WriteLine(sLine)
            ' The bytes 03 57 match CAN1's transmit ID, $357, and they are followed by fourteen
            ' bytes running from 01 to 0E.
            sLine = "11 12 01 02 03 57 01 02 03 04 05 06 07 08 09 0A 0B 0C 0D 0E"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

        Catch ex As Exception

        End Try

        If IsNothing(objTW) = False Then
            objTW.Close()
        End If
        If IsNothing(objStream) = False Then
            objStream.Close()
        End If

    End Sub
    ''' <summary>
    ''' CAN FD form of the previous script. It uses channels 02 and 03, transmit object 4 and
    ''' receive object 8, and the test side's IDs are reversed relative to the method above: $357
    ''' out and $246 in.
    ''' </summary>
    Private Sub ISO15765InitializationExampleCANFD()
        Dim objTW As System.IO.TextWriter = Nothing
        Dim objStream As Stream = Nothing

        Try

            objStream = New FileStream(Application.StartupPath & "\" & "AVTdwnFiles\ISO15765InitializationExampleCANFD.dwn", FileMode.Create, FileAccess.Write)

            objTW = New StreamWriter(objStream)

            Dim sLine As String

            sLine = ";GARVIDEX-425 User's Manual Example"
            objTW.WriteLine(sLine)
            sLine = ";ISO15765 Initialization Example - CAN FD"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";Notes:"
            objTW.WriteLine(sLine)
            sLine = ";Communicate using CAN-FD."
            objTW.WriteLine(sLine)
            sLine = ";Transmit CAN frames at ID = $357."
            objTW.WriteLine(sLine)
            sLine = ";Receive CAN frames at ID = $246."
            objTW.WriteLine(sLine)
            sLine = ";Address Extension (AE) is NOT being used."
            objTW.WriteLine(sLine)
            sLine = ";All CAN frames are to be padded with $FF."
            objTW.WriteLine(sLine)
            sLine = ";The CAN baud rates will be 500 Kbaud and 2 Mbaud."
            objTW.WriteLine(sLine)
            sLine = ";CAN2 object #4 to transmit and object #8 to receive."
            objTW.WriteLine(sLine)
            sLine = ";CAN3 to simulate the 'Module Under Test' by swapping the transmit and receive IDs"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";Reset GARVIDEX"
            objTW.WriteLine(sLine)
            sLine = "F1 A5"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";Setup CAN2 as the 'Test Equipment'"
            objTW.WriteLine(sLine)

            sLine = ";Set CAN2 to 500 Kbaud and 2 Mbaud."
            objTW.WriteLine(sLine)
            ' Compared with the classical method's 73 0A 02 02, this line adds the byte 0C and its
            ' first byte rises from 73 to 74. The added byte is the fast rate that the classical
            ' method's annotation says can be omitted.
            sLine = "74 0A 02 02 0C"
            objTW.WriteLine(sLine)

            sLine = ";Object #4, transmit, ID = $357."
            objTW.WriteLine(sLine)
            ' The object byte is 34 here but 04 in the classical method's matching line, a
            ' difference of $30. The next annotation names the FDF and BRS bits as what is set.
            sLine = "75 17 02 34 03 57"
            objTW.WriteLine(sLine)

            sLine = ";(FDF and BRS bits in the object byte are set to indicate CAN-FD.)"
            objTW.WriteLine(sLine)

            sLine = ";Object #8, receive, ID = $246."
            objTW.WriteLine(sLine)
            ' The receive object keeps a plain 08 object byte. The pairing and padding lines below
            ' name the transmit object as 04, not 34.
            sLine = "75 2A 02 08 02 46"
            objTW.WriteLine(sLine)

            sLine = ";Object #8 acceptance mask, all bits must match."
            objTW.WriteLine(sLine)
            sLine = "75 2C 02 08 07 FF"
            objTW.WriteLine(sLine)

            sLine = ";(FDF bit in the object byte is set, which is ‘must match’.)"
            objTW.WriteLine(sLine)

            sLine = ";Enable object #8 for receive."
            objTW.WriteLine(sLine)
            sLine = "74 04 02 08 01"
            objTW.WriteLine(sLine)

            sLine = ";If necessary, specify the maximum number of bytes in the data field."
            objTW.WriteLine(sLine)
            ' These two lines are annotation only, and no command line follows them.
            sLine = ";(Use the ‘7x 29’ command.)"
            objTW.WriteLine(sLine)

            sLine = ";Pair objects #4 and #8.  ‘AE’ is disabled."
            objTW.WriteLine(sLine)
            sLine = "74 28 02 04 08"
            objTW.WriteLine(sLine)

            sLine = ";(Order of the objects is not important.)"
            objTW.WriteLine(sLine)

            sLine = ";Enable padding for the transmit object.  Pad byte = FF."
            objTW.WriteLine(sLine)
            sLine = "75 27 02 04 01 FF"
            objTW.WriteLine(sLine)

            sLine = ";Enable CAN2 for operations."
            objTW.WriteLine(sLine)
            ' Closes the CAN2 block. The CAN3 block mirrors it with 03 as the channel byte and the
            ' two IDs swapped.
            sLine = "73 11 02 01"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";Setup CAN3 as the 'Module Under Test'"
            objTW.WriteLine(sLine)

            sLine = ";Set CAN3 to 500 Kbaud and 2 Mbaud."
            objTW.WriteLine(sLine)
            sLine = "74 0A 03 02 0C"
            objTW.WriteLine(sLine)

            sLine = ";Object #4, transmit, ID = $246."
            objTW.WriteLine(sLine)
            ' Uses the same FD object byte, 34, as CAN2's transmit line, with CAN2's receive ID,
            ' $246.
            sLine = "75 17 03 34 02 46"
            objTW.WriteLine(sLine)

            sLine = ";(FDF and BRS bits in the object byte are set to indicate CAN-FD.)"
            objTW.WriteLine(sLine)

            sLine = ";Object #8, receive, ID = $357."
            objTW.WriteLine(sLine)
            sLine = "75 2A 03 08 03 57"
            objTW.WriteLine(sLine)

            sLine = ";Object #8 acceptance mask, all bits must match."
            objTW.WriteLine(sLine)
            sLine = "75 2C 03 08 07 FF"
            objTW.WriteLine(sLine)

            sLine = ";(FDF bit in the object byte is set, which is ‘must match’.)"
            objTW.WriteLine(sLine)

            sLine = ";Enable object #8 for receive."
            objTW.WriteLine(sLine)
            sLine = "74 04 03 08 01"
            objTW.WriteLine(sLine)

            sLine = ";If necessary, specify the maximum number of bytes in the data field."
            objTW.WriteLine(sLine)
            sLine = ";(Use the ‘7x 29’ command.)"
            objTW.WriteLine(sLine)

            sLine = ";Pair objects #4 and #8.  ‘AE’ is disabled."
            objTW.WriteLine(sLine)
            sLine = "74 28 03 04 08"
            objTW.WriteLine(sLine)

            sLine = ";(Order of the objects is not important.)"
            objTW.WriteLine(sLine)

            sLine = ";Enable padding for the transmit object.  Pad byte = FF."
            objTW.WriteLine(sLine)
            sLine = "75 27 03 04 01 FF"
            objTW.WriteLine(sLine)

            sLine = ";Enable CAN3 for operations."
            objTW.WriteLine(sLine)
            sLine = "73 11 03 01"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";Send example transmit command from 'Test Equipment'"
            objTW.WriteLine(sLine)
            ' The bytes 02 34 03 57 match CAN2's channel byte, transmit object byte and ID $357.
            ' They are followed by twenty bytes running from 01 to 14.
            sLine = "11 18 02 34 03 57 01 02 03 04 05 06 07 08 09 0A 0B 0C 0D 0E 0F 10 11 12 13 14"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";Send example response from 'Module Under Test'"
            objTW.WriteLine(sLine)
            ' Uses CAN3's 03 34 02 46, its own transmit object byte and ID $246, followed by
            ' fourteen bytes running from 01 to 0E.
            sLine = "11 12 03 34 02 46 01 02 03 04 05 06 07 08 09 0A 0B 0C 0D 0E"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

        Catch ex As Exception

        End Try

        If IsNothing(objTW) = False Then
            objTW.Close()
        End If
        If IsNothing(objStream) = False Then
            objStream.Close()
        End If

    End Sub
    ''' <summary>
    ''' Classical CAN form with the same channels, objects and IDs as the CAN FD method. The
    ''' transmit object bytes are 04 instead of 34, and each baud line leaves out the fast-rate
    ''' byte.
    ''' </summary>
    Private Sub ISO15765InitializationExampleClassicalCAN()
        Dim objTW As System.IO.TextWriter = Nothing
        Dim objStream As Stream = Nothing

        Try

            objStream = New FileStream(Application.StartupPath & "\" & "AVTdwnFiles\ISO15765InitializationExampleClassicalCAN.dwn", FileMode.Create, FileAccess.Write)

            objTW = New StreamWriter(objStream)

            Dim sLine As String

            sLine = ";GARVIDEX-425 User's Manual Example"
            objTW.WriteLine(sLine)
            sLine = ";ISO15765 Initialization Example - Classical CAN"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";Notes:"
            objTW.WriteLine(sLine)
            sLine = ";Communicate using Classical CAN."
            objTW.WriteLine(sLine)
            sLine = ";Transmit CAN frames at ID = $246."
            objTW.WriteLine(sLine)
            sLine = ";Receive CAN frames at ID = $357."
            objTW.WriteLine(sLine)
            sLine = ";Address Extension (AE) is NOT being used."
            objTW.WriteLine(sLine)
            sLine = ";All CAN frames are to be padded with $FF."
            objTW.WriteLine(sLine)
            sLine = ";The CAN baud rate will be 500 Kbaud."
            objTW.WriteLine(sLine)
            sLine = ";CAN2 object #4 to transmit and object #8 to receive."
            objTW.WriteLine(sLine)
            sLine = ";CAN3 to simulate the 'Module Under Test' by swapping the transmit and receive IDs"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";Reset GARVIDEX"
            objTW.WriteLine(sLine)
            sLine = "F1 A5"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";Setup CAN2 as the 'Test Equipment'"
            objTW.WriteLine(sLine)

            sLine = ";Set CAN2 to 500 Kbaud."
            objTW.WriteLine(sLine)
            sLine = "73 0A 02 02"
            objTW.WriteLine(sLine)
            sLine = ";(Classical CAN will be used, so the ‘fast’ baud rate can be omitted from the command.)"
            objTW.WriteLine(sLine)

            sLine = ";Object #4, transmit, ID = $357."
            objTW.WriteLine(sLine)
            ' Object byte 04 has none of the $30 added in the FD method's matching line.
            sLine = "75 17 02 04 03 57"
            objTW.WriteLine(sLine)

            sLine = ";Object #8, receive, ID = $246."
            objTW.WriteLine(sLine)
            sLine = "75 2A 02 08 02 46"
            objTW.WriteLine(sLine)

            sLine = ";Object #8 acceptance mask, all bits must match."
            objTW.WriteLine(sLine)
            sLine = "75 2C 02 08 07 FF"
            objTW.WriteLine(sLine)
            sLine = ";(FDF bit is set for ‘must match’.)"
            objTW.WriteLine(sLine)

            sLine = ";Enable object #8 for receive."
            objTW.WriteLine(sLine)
            sLine = "74 04 02 08 01"
            objTW.WriteLine(sLine)

            sLine = ";Pair objects #4 and #8. ‘AE’ is disabled. Order of the objects is not important."
            objTW.WriteLine(sLine)
            sLine = "74 28 02 04 08"
            objTW.WriteLine(sLine)

            sLine = ";Enable padding for the transmit object.  Pad byte = FF."
            objTW.WriteLine(sLine)
            sLine = "75 27 02 04 01 FF"
            objTW.WriteLine(sLine)

            sLine = ";Enable CAN2 for operations."
            objTW.WriteLine(sLine)
            sLine = "73 11 02 01"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";Setup CAN3 as the 'Module Under Test'"
            objTW.WriteLine(sLine)

            sLine = ";Set CAN3 to 500 Kbaud."
            objTW.WriteLine(sLine)
            sLine = "73 0A 03 02"
            objTW.WriteLine(sLine)
            sLine = ";(Classical CAN will be used, so the ‘fast’ baud rate can be omitted from the command.)"
            objTW.WriteLine(sLine)

            sLine = ";Object #4, transmit, ID = $246."
            objTW.WriteLine(sLine)
            sLine = "75 17 03 04 02 46"
            objTW.WriteLine(sLine)

            sLine = ";Object #8, receive, ID = $357."
            objTW.WriteLine(sLine)
            sLine = "75 2A 03 08 03 57"
            objTW.WriteLine(sLine)

            sLine = ";Object #8 acceptance mask, all bits must match."
            objTW.WriteLine(sLine)
            sLine = "75 2C 03 08 07 FF"
            objTW.WriteLine(sLine)
            sLine = ";(FDF bit is set for ‘must match’.)"
            objTW.WriteLine(sLine)

            sLine = ";Enable object #8 for receive."
            objTW.WriteLine(sLine)
            sLine = "74 04 03 08 01"
            objTW.WriteLine(sLine)

            sLine = ";Pair objects #4 and #8.  ‘AE’ is disabled. Order of the objects is not important."
            objTW.WriteLine(sLine)
            sLine = "74 28 03 04 08"
            objTW.WriteLine(sLine)

            sLine = ";Enable padding for the transmit object.  Pad byte = FF."
            objTW.WriteLine(sLine)
            sLine = "75 27 03 04 01 FF"
            objTW.WriteLine(sLine)

            sLine = ";Enable CAN3 for operations."
            objTW.WriteLine(sLine)
            sLine = "73 11 03 01"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";Send example transmit command from 'Test Equipment'"
            objTW.WriteLine(sLine)
            ' Same layout as the FD example but with object byte 04, and four bytes A1 to A4 after
            ' the ID.
            sLine = "08 02 04 03 57 A1 A2 A3 A4"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";Send example response from 'Module Under Test'"
            objTW.WriteLine(sLine)
            ' Same reply as the FD method except that the object byte is 04.
            sLine = "11 12 03 04 02 46 01 02 03 04 05 06 07 08 09 0A 0B 0C 0D 0E"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

        Catch ex As Exception

        End Try

        If IsNothing(objTW) = False Then
            objTW.Close()
        End If
        If IsNothing(objStream) = False Then
            objStream.Close()
        End If

    End Sub
    ''' <summary>
    ''' Writes a LIN script that sets up channels 07 and 05 with four commands each. It then adds
    ''' three message lines, each followed by tab-indented annotation lines that break the message
    ''' into fields.
    ''' </summary>
    Private Sub LINCommunicationsExample()
        Dim objTW As System.IO.TextWriter = Nothing
        Dim objStream As Stream = Nothing

        Try

            objStream = New FileStream(Application.StartupPath & "\" & "AVTdwnFiles\LINCommunicationsExample.dwn", FileMode.Create, FileAccess.Write)

            objTW = New StreamWriter(objStream)

            Dim sLine As String

            sLine = ";GARVIDEX-425 User's Manual Example"
            objTW.WriteLine(sLine)
            sLine = ";LIN1CommunicationsExample"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";Notes:"
            objTW.WriteLine(sLine)
            sLine = ";Enable LIN1 operations"
            objTW.WriteLine(sLine)
            sLine = ";Receive a message from the LIN1 bus (passively)"
            objTW.WriteLine(sLine)
            sLine = ";Send a message to the LIN1 bus using the three possible transmit formats"
            objTW.WriteLine(sLine)
            sLine = ";Time stamps are disabled."
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";Reset GARVIDEX"
            objTW.WriteLine(sLine)
            sLine = "F1 A5"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";LIN0"
            objTW.WriteLine(sLine)
            sLine = ";enable LIN operations"
            objTW.WriteLine(sLine)
            ' Same setup commands as the first method's LIN blocks, but without the 53 02 timeout
            ' line and without periodic-message, counter or CRC lines.
            sLine = "53 69 07 01"
            objTW.WriteLine(sLine)

            sLine = ";Select LIN Baud Rate 19200"
            objTW.WriteLine(sLine)
            sLine = "53 50 07 03"
            objTW.WriteLine(sLine)

            sLine = ";Select LIN ChecksumType"
            objTW.WriteLine(sLine)
            sLine = "53 5A 07 01"
            objTW.WriteLine(sLine)

            sLine = ";Set LIN Query for ID byte only"
            objTW.WriteLine(sLine)
            sLine = "53 66 07 01"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")


            sLine = ";LIN1"
            objTW.WriteLine(sLine)
            sLine = ";enable LIN operations"
            objTW.WriteLine(sLine)
            sLine = "53 69 05 01"
            objTW.WriteLine(sLine)

            sLine = ";Select LIN Baud Rate 19200"
            objTW.WriteLine(sLine)
            sLine = "53 50 05 03"
            objTW.WriteLine(sLine)

            sLine = ";Select LIN ChecksumType"
            objTW.WriteLine(sLine)
            sLine = "53 5A 05 01"
            objTW.WriteLine(sLine)

            sLine = ";Set LIN Query for ID byte only"
            objTW.WriteLine(sLine)
            sLine = "53 66 05 01"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";  send message as a Master with data  --  this sends a complete message onto the network"
            objTW.WriteLine(sLine)
            ' Worked count: the low digit of 0B is B, which is 11, and exactly eleven bytes
            ' follow: 05, 01, B4 and the eight bytes 11 through 88.
            sLine = "0B 05 01 B4 11 22 33 44 55 66 77 88"
            objTW.WriteLine(sLine)
            ' vbTab after the semicolon indents each field description under its message line.
            sLine = ";" & vbTab & "0  indicates to the network"
            objTW.WriteLine(sLine)
            sLine = ";" & vbTab & "B  count of bytes to follow = $B = 11 decimal"
            objTW.WriteLine(sLine)
            sLine = ";" & vbTab & "05  channel 5 – LIN1"
            objTW.WriteLine(sLine)
            sLine = ";" & vbTab & "01  master node"
            objTW.WriteLine(sLine)
            sLine = ";" & vbTab & "B4  message ID"
            objTW.WriteLine(sLine)
            sLine = ";" & vbTab & "11 22 33 44 55 66 77 88  message data"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";  act as a Slave  --  the GARVIDEX-425 will wait (100 msec max.) for the Master to request data from the GARVIDEX-425 at the specified ID:"
            objTW.WriteLine(sLine)
            ' The count rule holds here too: the low digit 5 matches the five bytes 07 00 25 11 22
            ' after the first byte.
            sLine = "05 07 00 25 11 22"
            objTW.WriteLine(sLine)
            sLine = ";" & vbTab & "0  indicates to the network"
            objTW.WriteLine(sLine)
            sLine = ";" & vbTab & "5  count of bytes to follow"
            objTW.WriteLine(sLine)
            sLine = ";" & vbTab & "05  channel 5 – LIN1"
            objTW.WriteLine(sLine)
            sLine = ";" & vbTab & "00  slave node"
            objTW.WriteLine(sLine)
            sLine = ";" & vbTab & "C4  message ID"
            objTW.WriteLine(sLine)
            sLine = ";" & vbTab & "11 22  message data"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

            sLine = ";  send message as a Master without data  --  this elicits a response from a Slave node"
            objTW.WriteLine(sLine)
            ' With no data, the low digit 3 covers just 05 01 25, so adding bytes to this line
            ' means raising that digit to match.
            sLine = "03 05 01 25"
            objTW.WriteLine(sLine)
            sLine = ";" & vbTab & "0  indicates to the network"
            objTW.WriteLine(sLine)
            sLine = ";" & vbTab & "3  count of bytes to follow"
            objTW.WriteLine(sLine)
            sLine = ";" & vbTab & "05  channel 5 – LIN1"
            objTW.WriteLine(sLine)
            sLine = ";" & vbTab & "01  master node"
            objTW.WriteLine(sLine)
            sLine = ";" & vbTab & "25  message ID"
            objTW.WriteLine(sLine)
            objTW.WriteLine("")

        Catch ex As Exception

        End Try

        ' Same close order as in the other methods: the writer is closed first so its buffer is
        ' flushed, then the stream.
        If IsNothing(objTW) = False Then
            objTW.Close()
        End If
        If IsNothing(objStream) = False Then
            objStream.Close()
        End If

    End Sub

End Class
