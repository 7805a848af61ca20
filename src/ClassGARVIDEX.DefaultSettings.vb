Partial Public Class ClassGARVIDEX

    Partial Public Structure ConfigurationStruct

        ''' <summary>
        ''' Sets every field below to its default on Configuration rather than on Me. Each
        ''' assignment replaces the earlier value, so a second call discards changes made to these
        ''' fields since the last one. Only Configuration.GARVIDEX is resized with Preserve instead of
        ''' being overwritten.
        ''' </summary>
        Public Sub GARVIDEXInitializeSettings()

            ' Entries whose ModelTypes list leaves out GARVIDEX423 belong to the GARVIDEX843 and GARVIDEX853
            ' models, not to this default.
            Configuration.GARVIDEXModelType = GARVIDEXModelTypes.GARVIDEX423

            Configuration.NoOfDebugAVTs = -1
            Configuration.NoOfAVTsPerDut = 1

            Configuration.MaxNoOfCANPortsPerGARVIDEX = 2
            Configuration.MaxNoOfLINPortsPerGARVIDEX = 2
            Configuration.NoOfCANPortsPerGARVIDEX = 4
            Configuration.NoOfLINPortsPerGARVIDEX = 8

            Configuration.ConnectOnPowerup = False
            Configuration.ConnectOnPowerupTime = 10
            Configuration.DisconnectedTime = 1
            Configuration.ConnectBetweenAttemptTime = 1
            Configuration.ConnectOnLostConnectionAutomatic = False
            Configuration.Write_AVTCMDMessages = True

            Configuration.AllDUTInfoTheSameForAVTs = True
            Configuration.IpAddresses = "192.168.1.70"
            ' This starts equal to IpAddresses. Change both when changing the default so that the
            ' saved copy matches the current one.
            Configuration.IpAddressesSaved = "192.168.1.70"
            Configuration.IPPort = 10001
            Configuration.InitializeRcvMsgTime = 0.05
            Configuration.CommandsInBetweenTime = 0.0
            Configuration.DisablePeriodicsBeforeSendFlg = True
            Configuration.DisableMultiframePacketDetection = False
            Configuration.DTCsAvailable = False
            Configuration.BlackBoxAvailable = False

            Configuration.CTLUpdateTime = 0.5
            Configuration.CTLPWMUpdateTime = 0.5 'used for the GARVIDEX_DeviceDR.exe multiple access files
            Configuration.CTLExtraUpdateTime = 0.5 'used for the GARVIDEX_DeviceDR.exe multiple access files

            ' CAN0 and CAN1 default to buffer 2, the <Buffer_5> value given to
            ' ConfigObjectCANXmit_GARVIDEX423 below. Buffers 0 and 1 go to the 11-bit and 29-bit
            ' receive objects. CAN2 and CAN3 stay at 0.
            Configuration.GARVIDEX423BufferXmitBufferObjectCAN0 = 2
            Configuration.GARVIDEX423BufferXmitBufferObjectCAN1 = 2
            Configuration.GARVIDEX423BufferXmitBufferObjectCAN2 = 0
            Configuration.GARVIDEX423BufferXmitBufferObjectCAN3 = 0


            ' There are four calls, one for each CAN channel 0 to 3 named in the channel notes of
            ' this table.
            Configuration.ISO15765CAN0.Initialize()
            Configuration.ISO15765CAN1.Initialize()
            Configuration.ISO15765CAN2.Initialize()
            Configuration.ISO15765CAN3.Initialize()


            ' ReDim Preserve may change only the last bound of a two-dimensional array. If
            ' Configuration.GARVIDEX already exists with a different first bound, this line throws at
            ' run time, so calling the routine again after TestForm.TestInfo.NoOfDUTs has changed
            ' raises an error rather than resizing. Elements inside the kept bounds survive. The
            ' line reads NoOfAVTsPerDut, so it has to stay after that field is set above. With the
            ' default of 1 the second bound is 0, giving one adapter slot per DUT. If NoOfDUTs is
            ' 0 the first bound is -1 and the array is empty.
            ReDim Preserve Configuration.GARVIDEX(TestForm.TestInfo.NoOfDUTs - 1, Configuration.NoOfAVTsPerDut - 1)

            'initialize send commands table
            Configuration.CMD.MasterTimer.CommandString = "52 63 05" 'CAN Polling rate - used to initialize the each CAN channels timer for CM_PERIODIC  'bytes used to initialize the each CAN channels timer for CM_PERIODIC  
            ' Every entry in these tables has type _String and holds two-character hex groups
            ' separated by spaces. Placeholders are written in angle brackets, sometimes joined to
            ' a literal digit.
            Configuration.CMD.MasterTimer.CommandType = CommandTypes._String
            ' GARVIDEX423, the model set at the top of this routine, is not in this list.
            Configuration.CMD.MasterTimer.ModelTypes = "GARVIDEX843,GARVIDEX853"
            ' ReplaceNames and ReplaceNamesValues are comma-separated lists in matching order, one
            ' value per name. Entries with no named placeholder leave both empty.
            Configuration.CMD.MasterTimer.ReplaceNames = ""
            Configuration.CMD.MasterTimer.ReplaceNamesValues = ""

            Configuration.CMD.Reset.CommandString = "F1 A5" 'response "91 12" 'used to switch the GARVIDEX to CAN mode   'Write to Device: "Enter CAN Mode" (cmd = 0xF1 ctl = 0xA5 )     
            Configuration.CMD.Reset.CommandType = CommandTypes._String
            ' The RES.Reset entry below holds the 91 12 reply named in this entry's note and lists
            ' the same three models. Change the two entries together.
            Configuration.CMD.Reset.ModelTypes = "GARVIDEX843,GARVIDEX853,GARVIDEX423"
            Configuration.CMD.Reset.ReplaceNames = ""
            Configuration.CMD.Reset.ReplaceNamesValues = ""

            'initialize response table
            Configuration.RES.Reset.CommandString = "91 12" 'used to switch the GARVIDEX to CAN mode
            Configuration.RES.Reset.CommandType = CommandTypes._String
            Configuration.RES.Reset.ModelTypes = "GARVIDEX843,GARVIDEX853,GARVIDEX423"
            Configuration.RES.Reset.ReplaceNames = ""
            Configuration.RES.Reset.ReplaceNamesValues = ""

            'initialize CAN commands table
            Configuration.CAN_CMD.Mode_GARVIDEX853.CommandString = "E1 99" 'used to place GARVIDEX in CAN mode
            Configuration.CAN_CMD.Mode_GARVIDEX853.CommandType = CommandTypes._String
            Configuration.CAN_CMD.Mode_GARVIDEX853.ModelTypes = "GARVIDEX843,GARVIDEX853"
            Configuration.CAN_CMD.Mode_GARVIDEX853.ReplaceNames = ""
            Configuration.CAN_CMD.Mode_GARVIDEX853.ReplaceNamesValues = ""

            ' <Channel1> and <Channel_5> never appear in any ReplaceNames list, and neither does
            ' the x in 7x or 5x. This table gives them no value.
            Configuration.CAN_CMD.PeriodicGroup1Op_GARVIDEX853.CommandString = "7x 0C <Channel1> 01 01" 'GARVIDEX853 - not needed for GARVIDEX423  'Periodic Parameters CTL Register Selection (cmd = 0x0C  ctl = 0x00 (Channel 0) 0x01 (Channel 1) 0x02 (Channel 2) 0x03 (Channel 3) ident = 0x02 )
            Configuration.CAN_CMD.PeriodicGroup1Op_GARVIDEX853.CommandType = CommandTypes._String
            Configuration.CAN_CMD.PeriodicGroup1Op_GARVIDEX853.ModelTypes = "GARVIDEX843,GARVIDEX853"
            Configuration.CAN_CMD.PeriodicGroup1Op_GARVIDEX853.ReplaceNames = ""
            Configuration.CAN_CMD.PeriodicGroup1Op_GARVIDEX853.ReplaceNamesValues = ""

            ' This differs from the group 1 entry only in the byte after the channel: 02 instead
            ' of 01.
            Configuration.CAN_CMD.PeriodicGroup2Op_GARVIDEX853.CommandString = "7x 0C <Channel1> 02 01" 'GARVIDEX853 - not needed for GARVIDEX423 'Periodic Parameters CTL Register Selection (cmd = 0x0C  ctl = 0x00 (Channel 0) 0x01 (Channel 1) 0x02 (Channel 2) 0x03 (Channel 3) ident = 0x02 )
            Configuration.CAN_CMD.PeriodicGroup2Op_GARVIDEX853.CommandType = CommandTypes._String
            Configuration.CAN_CMD.PeriodicGroup2Op_GARVIDEX853.ModelTypes = "GARVIDEX843,GARVIDEX853"
            Configuration.CAN_CMD.PeriodicGroup2Op_GARVIDEX853.ReplaceNames = ""
            Configuration.CAN_CMD.PeriodicGroup2Op_GARVIDEX853.ReplaceNamesValues = ""

            Configuration.CAN_CMD.RcvFlowControlID_GARVIDEX853.CommandString = "7x 0F <Channel1> <FlowControlID4>" 'GARVIDEX853 - not needed for GARVIDEX423 'Receive Flow control ID  'ccc = Channel/Can number (Channel 0, 1, 2, 3) ffff = Flow Control ID Receive Negative responses Send to Host (GARVIDEX Sends to Host) Or Process Negative responses Internally (GARVIDEX discards) = ctl.Bit7  '0=Send to Host (Default) (cmd = 0x0F  ctl = 0x0ccc  ident = 0x00ffff )  '1=Process Internally (cmd = 0x0F  ctl = 0x8ccc  ident = 0x00ffff ) ccc = Channel/Can number (Channel 0, 1, 2, 3) ffff= Flow Control ID
            Configuration.CAN_CMD.RcvFlowControlID_GARVIDEX853.CommandType = CommandTypes._String
            Configuration.CAN_CMD.RcvFlowControlID_GARVIDEX853.ModelTypes = "GARVIDEX843,GARVIDEX853"
            Configuration.CAN_CMD.RcvFlowControlID_GARVIDEX853.ReplaceNames = "<FlowControlID4>"
            Configuration.CAN_CMD.RcvFlowControlID_GARVIDEX853.ReplaceNamesValues = "07 E0"

            Configuration.CAN_CMD.DisablePad_GARVIDEX853.CommandString = "7x 27 <Channel1> 00" 'GARVIDEX853 - not needed for GARVIDEX423 'Configure Padding
            Configuration.CAN_CMD.DisablePad_GARVIDEX853.CommandType = CommandTypes._String
            Configuration.CAN_CMD.DisablePad_GARVIDEX853.ModelTypes = "GARVIDEX843,GARVIDEX853"
            Configuration.CAN_CMD.DisablePad_GARVIDEX853.ReplaceNames = ""
            Configuration.CAN_CMD.DisablePad_GARVIDEX853.ReplaceNamesValues = ""

            ' This string ends in a literal 00 rather than <PaddingByte1>, so it keeps 00 whatever
            ' value PaddingByte is given further down.
            Configuration.CAN_CMD.EnablePad_GARVIDEX853.CommandString = "7x 27 <Channel1> 01 00" 'GARVIDEX853 - not needed for GARVIDEX423 'Padding Byte
            Configuration.CAN_CMD.EnablePad_GARVIDEX853.CommandType = CommandTypes._String
            Configuration.CAN_CMD.EnablePad_GARVIDEX853.ModelTypes = "GARVIDEX843,GARVIDEX853"
            Configuration.CAN_CMD.EnablePad_GARVIDEX853.ReplaceNames = ""
            Configuration.CAN_CMD.EnablePad_GARVIDEX853.ReplaceNamesValues = ""

            Configuration.CAN_CMD.MM_GARVIDEX853.CommandString = "7x 2B <Channel1> <MM1>" 'GARVIDEX853 - not needed for GARVIDEX423 'CAN_DIS_MM (cmd = 0x2B ctl (or channel) = 0x0Ehi Aperiodic receive only = 0x02 ident=default 0x00) 
            Configuration.CAN_CMD.MM_GARVIDEX853.CommandType = CommandTypes._String
            Configuration.CAN_CMD.MM_GARVIDEX853.ModelTypes = "GARVIDEX843,GARVIDEX853"
            Configuration.CAN_CMD.MM_GARVIDEX853.ReplaceNames = "<MM1>"
            Configuration.CAN_CMD.MM_GARVIDEX853.ReplaceNamesValues = "02"

            Configuration.CAN_CMD.DisableAE_GARVIDEX853.CommandString = "7x 30 <Channel1> 00" 'GARVIDEX853 - not needed for GARVIDEX423 'Disable Adaptive Erase
            Configuration.CAN_CMD.DisableAE_GARVIDEX853.CommandType = CommandTypes._String
            Configuration.CAN_CMD.DisableAE_GARVIDEX853.ModelTypes = "GARVIDEX843,GARVIDEX853"
            Configuration.CAN_CMD.DisableAE_GARVIDEX853.ReplaceNames = ""
            Configuration.CAN_CMD.DisableAE_GARVIDEX853.ReplaceNamesValues = ""

            ' Disable and enable adaptive erase differ only in the last byte, 00 versus 01.
            Configuration.CAN_CMD.EnableAE_GARVIDEX853.CommandString = "7x 30 <Channel1> 01" 'GARVIDEX853 - not needed for GARVIDEX423 'Enable Adaptive Erase
            Configuration.CAN_CMD.EnableAE_GARVIDEX853.CommandType = CommandTypes._String
            Configuration.CAN_CMD.EnableAE_GARVIDEX853.ModelTypes = "GARVIDEX843,GARVIDEX853"
            Configuration.CAN_CMD.EnableAE_GARVIDEX853.ReplaceNames = ""
            Configuration.CAN_CMD.EnableAE_GARVIDEX853.ReplaceNamesValues = ""

            Configuration.CAN_CMD.PeriodicInterval_GARVIDEX853.CommandString = "7x 1B 0<Channel_5> <PeriodicMsgNo1> <PeriodicIntervalCount1>" 'GARVIDEX853 - not needed for GARVIDEX423 ' PeriodicMsg_7  ' ccc = Channel/Can number (Channel 1, 2, 3, 4 ) ( Also applies to CAN Channel 0 for Data received group 1 ) dd = periodic msg number 00 to 0E  Mode =  0 Disable  1 Enable 'GARVIDEX843 and GARVIDEX853 Mode =  0 Disable  1 Enable 'GARVIDEX423 only aabb = periodic interval/16 = number of 16ms intervals 'PeriodicIntervalCount1 = periodic interval/16 = number of 16ms intervals 'PeriodicIntervalCount1=-1 to disable
            Configuration.CAN_CMD.PeriodicInterval_GARVIDEX853.CommandType = CommandTypes._String
            ' From here on the model lists are written with spaces around the commas ("GARVIDEX843 ,
            ' GARVIDEX853"), while earlier entries use "GARVIDEX843,GARVIDEX853". Both spellings occur in this
            ' table.
            Configuration.CAN_CMD.PeriodicInterval_GARVIDEX853.ModelTypes = "GARVIDEX843 , GARVIDEX853"
            Configuration.CAN_CMD.PeriodicInterval_GARVIDEX853.ReplaceNames = "<PeriodicMsgNo1>,<PeriodicIntervalCount1>"
            Configuration.CAN_CMD.PeriodicInterval_GARVIDEX853.ReplaceNamesValues = ""

            ' The first two placeholders have no space between them, so their digits join into one
            ' byte. With the value 4 and channel 1 the string starts "7x 2A 41". The literal 0
            ' before <ACCEPT_ID_5> turns its value 0 into "00". Channel and these flag values must
            ' therefore be single hex digits, or the byte grows to three characters. On channel 0
            ' the whole default reads "7x 2A 40 00 07 FF".
            Configuration.CAN_CMD.ACCEPT_ID_11Bit_GARVIDEX853.CommandString = "7x 2A <_11_29Bit_RTR_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"  'GARVIDEX853 - not needed for GARVIDEX423  'DeviceAdapterServer.Packet ccc = Channel/Can number (Channel 0, 1, 2, 3 ) dddd = Accept Filter ID Filter   <_11_29Bit_RTR_bb = 000 (11 Bit), 001 (11 Bit RTR), 010 (29 Bit)(Bit 5), 011 (29 Bit RTR),100 (11 Bit), 101 (11 Bit RTR), 110 (29 Bit), 111 (29 Bit RTR)(Bit 5) ' ( aabb, ccddeeff gg represent 11 bit accept filter ID ) 
            Configuration.CAN_CMD.ACCEPT_ID_11Bit_GARVIDEX853.CommandType = CommandTypes._String
            Configuration.CAN_CMD.ACCEPT_ID_11Bit_GARVIDEX853.ModelTypes = "GARVIDEX843 , GARVIDEX853"
            Configuration.CAN_CMD.ACCEPT_ID_11Bit_GARVIDEX853.ReplaceNames = "<_11_29Bit_RTR_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
            ' The three values pair with the three names by position: <_11_29Bit_RTR_5>=4,
            ' <ACCEPT_ID_5>=0, <ACCEPT_Value4>=07 FF. Keep the count and order of both lists
            ' equal. 07 FF is the largest 11-bit CAN identifier.
            Configuration.CAN_CMD.ACCEPT_ID_11Bit_GARVIDEX853.ReplaceNamesValues = "4,0,07 FF"

            Configuration.CAN_CMD.ACCEPT_ID_29Bit_GARVIDEX853.CommandString = "7x 2A <_11_29Bit_RTR_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"  'GARVIDEX853 - not needed for GARVIDEX423  'DeviceAdapterServer.Packet ccc = Channel/Can number (Channel 0, 1, 2, 3 ) dddd = Accept Filter ID Filter   <_11_29Bit_RTR_bb = 000 (11 Bit), 001 (11 Bit RTR), 010 (29 Bit)(Bit 5), 011 (29 Bit RTR),100 (11 Bit), 101 (11 Bit RTR), 110 (29 Bit), 111 (29 Bit RTR)(Bit 5) ' ( aabb, ccddeeff gg represent 29 bit accept filter ID ) 
            Configuration.CAN_CMD.ACCEPT_ID_29Bit_GARVIDEX853.CommandType = CommandTypes._String
            Configuration.CAN_CMD.ACCEPT_ID_29Bit_GARVIDEX853.ModelTypes = "GARVIDEX843 , GARVIDEX853"
            Configuration.CAN_CMD.ACCEPT_ID_29Bit_GARVIDEX853.ReplaceNames = "<_11_29Bit_RTR_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
            ' The flag digit is C here against 4 for the 11-bit entry, and 1F FF FF FF is the
            ' largest 29-bit identifier. On channel 0 the string becomes "7x 2A C0 01 1F FF FF
            ' FF".
            Configuration.CAN_CMD.ACCEPT_ID_29Bit_GARVIDEX853.ReplaceNamesValues = "C,1,1F FF FF FF"

            Configuration.CAN_CMD.Mask_11bit_GARVIDEX853.CommandString = "7x 2C <_11_29Bit_RTRMask_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>" 'GARVIDEX853 - not needed for GARVIDEX423 'DeviceAdapterServer.Packet ccc = Channel/Can number (Channel 0, 1, 2, 3 ) dddd = Accept Filter ID Mask  <_11_29Bit_RTRMask_bb = 000 (11 Bit Mask), 001 (11 Bit RTR Mask), 010 (29 Bit Mask)(Bit 5), 011 (29 Bit RTR Mask),100 (11 Bit Mask), 101 (11 Bit RTR Mask), 110 (29 Bit Mask), 111 (29 Bit RTR Mask)(Bit 5) ' ( aabb, ccddeeff gg represent 11 bit accept filter ID ) 
            Configuration.CAN_CMD.Mask_11bit_GARVIDEX853.CommandType = CommandTypes._String
            Configuration.CAN_CMD.Mask_11bit_GARVIDEX853.ModelTypes = "GARVIDEX843 , GARVIDEX853"
            Configuration.CAN_CMD.Mask_11bit_GARVIDEX853.ReplaceNames = "<_11_29Bit_RTRMask_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
            ' Both GARVIDEX853 mask entries carry the flag digit C, while the accept entries use 4 for
            ' 11-bit and C for 29-bit.
            Configuration.CAN_CMD.Mask_11bit_GARVIDEX853.ReplaceNamesValues = "C,0,07 FF"

            Configuration.CAN_CMD.Mask_29bit_GARVIDEX853.CommandString = "7x 2C <_11_29Bit_RTRMask_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>" 'GARVIDEX853 - not needed for GARVIDEX423 'DeviceAdapterServer.Packet ccc = Channel/Can number (Channel 0, 1, 2, 3 ) dddd = Accept Filter ID Mask  <_11_29Bit_RTRMask_bb = 000 (11 Bit Mask), 001 (11 Bit RTR Mask), 010 (29 Bit Mask)(Bit 5), 011 (29 Bit RTR Mask),100 (11 Bit Mask), 101 (11 Bit RTR Mask), 110 (29 Bit Mask), 111 (29 Bit RTR Mask)(Bit 5) ' ( aabb, ccddeeff gg represent 29 bit accept filter ID ) 
            Configuration.CAN_CMD.Mask_29bit_GARVIDEX853.CommandType = CommandTypes._String
            Configuration.CAN_CMD.Mask_29bit_GARVIDEX853.ModelTypes = "GARVIDEX843 , GARVIDEX853"
            Configuration.CAN_CMD.Mask_29bit_GARVIDEX853.ReplaceNames = "<_11_29Bit_RTRMask_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
            Configuration.CAN_CMD.Mask_29bit_GARVIDEX853.ReplaceNamesValues = "C,1,1F FF FF FF"

            ' The six port-2/3 baud entries are the generic BAUD_* strings with one more byte
            ' appended from <GARVIDEX423_PortIdx2_3BaudRateSecondary1>, which is 0C in every one of
            ' them. The 500K form, for example, reads "7x 0A <Channel1> 02 0C".
            Configuration.CAN_CMD.BAUD_33K_GARVIDEX423_PortIdx2_3.CommandString = "7x 0A <Channel1> 0A <GARVIDEX423_PortIdx2_3BaudRateSecondary1>"  'GARVIDEX423 - not needed for GARVIDEX853  ''set secondary can channel baud rate ccc = Channel/Can number (Channel 2, 3 )  ( cc = 0A GARVIDEX423,  0C GARVIDEX853  (33kb) fixed speeds )  '' ( cmd = 0x0A ctl&0x03 = 0A (33kb) fixed speeds  p0 = baud rate parameter index 0, 1 )
            Configuration.CAN_CMD.BAUD_33K_GARVIDEX423_PortIdx2_3.CommandType = CommandTypes._String
            Configuration.CAN_CMD.BAUD_33K_GARVIDEX423_PortIdx2_3.ModelTypes = "GARVIDEX423"
            Configuration.CAN_CMD.BAUD_33K_GARVIDEX423_PortIdx2_3.ReplaceNames = "<GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
            Configuration.CAN_CMD.BAUD_33K_GARVIDEX423_PortIdx2_3.ReplaceNamesValues = "0C"

            Configuration.CAN_CMD.BAUD_83K_GARVIDEX423_PortIdx2_3.CommandString = "7x 0A <Channel1> 0B <GARVIDEX423_PortIdx2_3BaudRateSecondary1>"  'GARVIDEX423 - not needed for GARVIDEX853  ''set secondary can channel baud rate ccc = Channel/Can number (Channel 2, 3 )  ( cc = 0A GARVIDEX423,  0C GARVIDEX853  (83kb) fixed speeds )  '' (cmd = 0x0A ctl&0x03 = 0B (83kb) fixed speeds  p0 = baud rate parameter index 0, 1 )
            Configuration.CAN_CMD.BAUD_83K_GARVIDEX423_PortIdx2_3.CommandType = CommandTypes._String
            Configuration.CAN_CMD.BAUD_83K_GARVIDEX423_PortIdx2_3.ModelTypes = "GARVIDEX423"
            Configuration.CAN_CMD.BAUD_83K_GARVIDEX423_PortIdx2_3.ReplaceNames = "<GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
            Configuration.CAN_CMD.BAUD_83K_GARVIDEX423_PortIdx2_3.ReplaceNamesValues = "0C"

            Configuration.CAN_CMD.BAUD_125K_GARVIDEX423_PortIdx2_3.CommandString = "7x 0A <Channel1> 04 <GARVIDEX423_PortIdx2_3BaudRateSecondary1>"  'GARVIDEX423 - not needed for GARVIDEX853  ''set secondary can channel baud rate ccc = Channel/Can number (Channel 2, 3 )  ( cc = 0A GARVIDEX423,  0C GARVIDEX853 (125kb) fixed speeds )  '' (cmd = 0x0A ctl&0x03 = 04 (125 kb) fixed speeds  p0 = baud rate parameter index 0, 1 )
            Configuration.CAN_CMD.BAUD_125K_GARVIDEX423_PortIdx2_3.CommandType = CommandTypes._String
            Configuration.CAN_CMD.BAUD_125K_GARVIDEX423_PortIdx2_3.ModelTypes = "GARVIDEX423"
            Configuration.CAN_CMD.BAUD_125K_GARVIDEX423_PortIdx2_3.ReplaceNames = "<GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
            Configuration.CAN_CMD.BAUD_125K_GARVIDEX423_PortIdx2_3.ReplaceNamesValues = "0C"

            Configuration.CAN_CMD.BAUD_250K_GARVIDEX423_PortIdx2_3.CommandString = "7x 0A <Channel1> 03 <GARVIDEX423_PortIdx2_3BaudRateSecondary1>"  'GARVIDEX423 - not needed for GARVIDEX853  ''set secondary can channel baud rate ccc = Channel/Can number (Channel 2, 3 )  ( cc = 0A GARVIDEX423,  0C GARVIDEX853  (250kb) fixed speeds )  '' (cmd = 0x0A ctl&0x03 = 03 (250kb) fixed speeds  p0 = baud rate parameter index 0, 1 )
            Configuration.CAN_CMD.BAUD_250K_GARVIDEX423_PortIdx2_3.CommandType = CommandTypes._String
            Configuration.CAN_CMD.BAUD_250K_GARVIDEX423_PortIdx2_3.ModelTypes = "GARVIDEX423"
            Configuration.CAN_CMD.BAUD_250K_GARVIDEX423_PortIdx2_3.ReplaceNames = "<GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
            Configuration.CAN_CMD.BAUD_250K_GARVIDEX423_PortIdx2_3.ReplaceNamesValues = "0C"

            Configuration.CAN_CMD.BAUD_500K_GARVIDEX423_PortIdx2_3.CommandString = "7x 0A <Channel1> 02 <GARVIDEX423_PortIdx2_3BaudRateSecondary1>"  'GARVIDEX423 - not needed for GARVIDEX853  ''set secondary can channel baud rate ccc = Channel/Can number (Channel 2, 3 )  ( cc = 0A GARVIDEX423,  0C GARVIDEX853 (500kb) fixed speeds )  '' (cmd = 0x0A ctl&0x03 = 02 (500kb) fixed speeds  p0 = baud rate parameter index 0, 1 )
            Configuration.CAN_CMD.BAUD_500K_GARVIDEX423_PortIdx2_3.CommandType = CommandTypes._String
            Configuration.CAN_CMD.BAUD_500K_GARVIDEX423_PortIdx2_3.ModelTypes = "GARVIDEX423"
            Configuration.CAN_CMD.BAUD_500K_GARVIDEX423_PortIdx2_3.ReplaceNames = "<GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
            Configuration.CAN_CMD.BAUD_500K_GARVIDEX423_PortIdx2_3.ReplaceNamesValues = "0C"

            Configuration.CAN_CMD.BAUD_1000K_GARVIDEX423_PortIdx2_3.CommandString = "7x 0A <Channel1> 01 <GARVIDEX423_PortIdx2_3BaudRateSecondary1>"  'GARVIDEX423 - not needed for GARVIDEX853  ''set secondary can channel baud rate ccc = Channel/Can number (Channel 2, 3 )  ( cc = 0A GARVIDEX423,  0C GARVIDEX853  (1000kb) fixed speeds )  '' (cmd = 0x0A ctl&0x03 = 01 (1000kb) fixed speeds  p0 = baud rate parameter index 0, 1 )
            Configuration.CAN_CMD.BAUD_1000K_GARVIDEX423_PortIdx2_3.CommandType = CommandTypes._String
            Configuration.CAN_CMD.BAUD_1000K_GARVIDEX423_PortIdx2_3.ModelTypes = "GARVIDEX423"
            Configuration.CAN_CMD.BAUD_1000K_GARVIDEX423_PortIdx2_3.ReplaceNames = "<GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
            Configuration.CAN_CMD.BAUD_1000K_GARVIDEX423_PortIdx2_3.ReplaceNamesValues = "0C"

            ' The GARVIDEX423 count goes into <PeriodicIntervalCount2>, the GARVIDEX853 count into
            ' <PeriodicIntervalCount1>. A value supplied under one name does not fill the other
            ' model's string. By the rule in the note, a 160 ms interval is 160 / 16 = 10 counts.
            Configuration.CAN_CMD.PeriodicInterval_GARVIDEX423.CommandString = "7x 1B 0<Channel_5> <PeriodicMsgNo1> <PeriodicIntervalCount2>"  'GARVIDEX423 - not needed for GARVIDEX853  '' PeriodicMsg_7 ''  ccc = Channel/Can number (Channel 1, 2, 3, 4 ) ( Also applies to CAN Channel 0 for Data received group 1 )  dd = periodic msg number 00 to 0E Mode =  0 Disable  1 Enable 'GARVIDEX843 and GARVIDEX853 ''PeriodicIntervalCount1 = periodic interval/16 = number of 16ms intervals Mode =  0 Disable  1 Enable 'GARVIDEX423 only ''PeriodicIntervalCount2 = periodic interval/16 = number of 16ms intervals (FF=disabled)
            Configuration.CAN_CMD.PeriodicInterval_GARVIDEX423.CommandType = CommandTypes._String
            Configuration.CAN_CMD.PeriodicInterval_GARVIDEX423.ModelTypes = "GARVIDEX423"
            Configuration.CAN_CMD.PeriodicInterval_GARVIDEX423.ReplaceNames = "<PeriodicMsgNo1>,<PeriodicIntervalCount2>"
            Configuration.CAN_CMD.PeriodicInterval_GARVIDEX423.ReplaceNamesValues = ""

            ' Same template as the GARVIDEX853 accept entry; only the values differ. The GARVIDEX423 flag
            ' digit is 0 for both widths, so channel 2 gives "7x 2A 02 00 07 FF".
            Configuration.CAN_CMD.ACCEPT_ID_11Bit_GARVIDEX423.CommandString = "7x 2A <_11_29Bit_RTR_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"  'GARVIDEX423 - not needed for GARVIDEX853  ''DeviceAdapterServer.Packet ccc = Channel/Can number (Channel 0, 1, 2, 3 )   dddd = Accept Filter ID Filter    <_11_29Bit_RTR_bb = 000 (11 Bit), 001 (11 Bit RTR), 010 (29 Bit)(Bit 5), 011 (29 Bit RTR),100 (11 Bit), 101 (11 Bit RTR), 110 (29 Bit), 111 (29 Bit RTR)(Bit 5)  '( aabb, ccddeeff gg represent 11 bit accept filter ID ) 
            Configuration.CAN_CMD.ACCEPT_ID_11Bit_GARVIDEX423.CommandType = CommandTypes._String
            Configuration.CAN_CMD.ACCEPT_ID_11Bit_GARVIDEX423.ModelTypes = "GARVIDEX423"
            Configuration.CAN_CMD.ACCEPT_ID_11Bit_GARVIDEX423.ReplaceNames = "<_11_29Bit_RTR_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
            Configuration.CAN_CMD.ACCEPT_ID_11Bit_GARVIDEX423.ReplaceNamesValues = "0,0,07 FF"

            Configuration.CAN_CMD.ACCEPT_ID_29Bit_GARVIDEX423.CommandString = "7x 2A <_11_29Bit_RTR_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"  'GARVIDEX423 - not needed for GARVIDEX853  ''DeviceAdapterServer.Packet ccc = Channel/Can number (Channel 0, 1, 2, 3 ) dddd = Accept Filter ID Filter   <_11_29Bit_RTR_bb = 000 (11 Bit), 001 (11 Bit RTR), 010 (29 Bit)(Bit 5), 011 (29 Bit RTR),100 (11 Bit), 101 (11 Bit RTR), 110 (29 Bit), 111 (29 Bit RTR)(Bit 5)  '( aabb, ccddeeff gg represent 29 bit accept filter ID ) 
            Configuration.CAN_CMD.ACCEPT_ID_29Bit_GARVIDEX423.CommandType = CommandTypes._String
            Configuration.CAN_CMD.ACCEPT_ID_29Bit_GARVIDEX423.ModelTypes = "GARVIDEX423"
            Configuration.CAN_CMD.ACCEPT_ID_29Bit_GARVIDEX423.ReplaceNames = "<_11_29Bit_RTR_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
            Configuration.CAN_CMD.ACCEPT_ID_29Bit_GARVIDEX423.ReplaceNamesValues = "0,1,1F FF FF FF"

            Configuration.CAN_CMD.Mask_11Bit_GARVIDEX423.CommandString = "7x 2C <_11_29Bit_RTRMask_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"  'GARVIDEX423 - not needed for GARVIDEX853 ''DeviceAdapterServer.Packet ccc = Channel/Can number (Channel 0, 1, 2, 3 )  dddd = Accept Filter ID Mask   <_11_29Bit_RTRMask_bb = 000 (11 Bit Mask), 001 (11 Bit RTR Mask), 010 (29 Bit Mask)(Bit 5), 011 (29 Bit RTR Mask),100 (11 Bit Mask), 101 (11 Bit RTR Mask), 110 (29 Bit Mask), 111 (29 Bit RTR Mask)(Bit 5) '( aabb, ccddeeff gg represent 11 bit accept filter ID ) 
            Configuration.CAN_CMD.Mask_11Bit_GARVIDEX423.CommandType = CommandTypes._String
            Configuration.CAN_CMD.Mask_11Bit_GARVIDEX423.ModelTypes = "GARVIDEX423"
            Configuration.CAN_CMD.Mask_11Bit_GARVIDEX423.ReplaceNames = "<_11_29Bit_RTRMask_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
            Configuration.CAN_CMD.Mask_11Bit_GARVIDEX423.ReplaceNamesValues = "0,0,00 00"

            Configuration.CAN_CMD.Mask_29Bit_GARVIDEX423.CommandString = "7x 2C <_11_29Bit_RTRMask_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"  'GARVIDEX423 - not needed for GARVIDEX853 ''DeviceAdapterServer.Packet ccc = Channel/Can number (Channel 0, 1, 2, 3 )  dddd = Accept Filter ID Mask   <_11_29Bit_RTRMask_bb = 000 (11 Bit Mask), 001 (11 Bit RTR Mask), 010 (29 Bit Mask)(Bit 5), 011 (29 Bit RTR Mask),100 (11 Bit Mask), 101 (11 Bit RTR Mask), 110 (29 Bit Mask), 111 (29 Bit RTR Mask)(Bit 5) '( aabb, ccddeeff gg represent 29 bit accept filter ID ) 
            Configuration.CAN_CMD.Mask_29Bit_GARVIDEX423.CommandType = CommandTypes._String
            Configuration.CAN_CMD.Mask_29Bit_GARVIDEX423.ModelTypes = "GARVIDEX423"
            Configuration.CAN_CMD.Mask_29Bit_GARVIDEX423.ReplaceNames = "<_11_29Bit_RTRMask_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
            ' The GARVIDEX423 masks default to zero bytes, where the GARVIDEX853 masks carry 07 FF and 1F FF
            ' FF FF. On channel 1 this entry comes out as "7x 2C 01 01 00 00 00 00".
            Configuration.CAN_CMD.Mask_29Bit_GARVIDEX423.ReplaceNamesValues = "0,1,00 00 00 00"

            ' Each GARVIDEX423 object command is three single hex digits, each padded with a literal 0.
            ' On channel 1 this 11-bit receive entry gives "7x 04 01 00 01", the 29-bit receive
            ' entry "7x 04 01 01 01" and the transmit entry "7x 04 01 02 02". Buffers 0, 1 and 2
            ' are taken in that order by these three entries.
            Configuration.CAN_CMD.ConfigObjectCANRcv_11Bit_GARVIDEX423.CommandString = "7x 04 0<Channel_5> 0<Buffer_5> 0<BufferEnXmitRcv_5>"  'GARVIDEX423 - not needed for GARVIDEX853  ''Receive Buffer to Host ''cc = Channel/Can number (Channel 0, 1, 2, 3 ) ee = Received Buffer number for Can Channel (Buffers 0 to 4) gg = Assigned Receive Queue (Configured for Queue 0)   cmd = 0x04  ctl or channel = xxcc  ident = 00eeaagg  'aa = '(Rcv +XToHost 1) 11 bit FID  'aa = '(Rcv +XToHost 3) 29 bit FID  'aa = '(Rcv +XNoHost 5) 11 bit FID  'aa = '(Rcv +XNoHost 7) 29 bit FID  ''Transmit Buffer no on Host (to GARVIDEX) ''cc = Channel/Can number (Channel 0, 1, 2, 3 ) ee = Xmit Buffer number for Can Channel (Buffers 0 to 4) gg = Assigned Transmit Queue (Configured for Queue 0)   cmd = 0x04  ctl or channel = xxcc  ident = 00eeaagg  'aa = '(Rcv +XNoHost 1) 11 bit FID  'aa = '(Rcv +XNoHost 3) 29 bit FID 
            Configuration.CAN_CMD.ConfigObjectCANRcv_11Bit_GARVIDEX423.CommandType = CommandTypes._String
            Configuration.CAN_CMD.ConfigObjectCANRcv_11Bit_GARVIDEX423.ModelTypes = "GARVIDEX423"
            Configuration.CAN_CMD.ConfigObjectCANRcv_11Bit_GARVIDEX423.ReplaceNames = "<Buffer_5>,<BufferEnXmitRcv_5>"
            Configuration.CAN_CMD.ConfigObjectCANRcv_11Bit_GARVIDEX423.ReplaceNamesValues = "0,1"

            Configuration.CAN_CMD.ConfigObjectCANRcv_29Bit_GARVIDEX423.CommandString = "7x 04 0<Channel_5> 0<Buffer_5> 0<BufferEnXmitRcv_5>"  'GARVIDEX423 - not needed for GARVIDEX853  ''Receive Buffer to Host ''cc = Channel/Can number (Channel 0, 1, 2, 3 ) ee = Received Buffer number for Can Channel (Buffers 0 to 4) gg = Assigned Receive Queue (Configured for Queue 0)   cmd = 0x04  ctl or channel = xxcc  ident = 00eeaagg  'aa = '(Rcv +XToHost 1) 11 bit FID  'aa = '(Rcv +XToHost 3) 29 bit FID  'aa = '(Rcv +XNoHost 5) 11 bit FID  'aa = '(Rcv +XNoHost 7) 29 bit FID  ''Transmit Buffer no on Host (to GARVIDEX) ''cc = Channel/Can number (Channel 0, 1, 2, 3 ) ee = Xmit Buffer number for Can Channel (Buffers 0 to 4) gg = Assigned Transmit Queue (Configured for Queue 0)   cmd = 0x04  ctl or channel = xxcc  ident = 00eeaagg  'aa = '(Rcv +XNoHost 1) 11 bit FID  'aa = '(Rcv +XNoHost 3) 29 bit FID 
            Configuration.CAN_CMD.ConfigObjectCANRcv_29Bit_GARVIDEX423.CommandType = CommandTypes._String
            Configuration.CAN_CMD.ConfigObjectCANRcv_29Bit_GARVIDEX423.ModelTypes = "GARVIDEX423"
            Configuration.CAN_CMD.ConfigObjectCANRcv_29Bit_GARVIDEX423.ReplaceNames = "<Buffer_5>,<BufferEnXmitRcv_5>"
            Configuration.CAN_CMD.ConfigObjectCANRcv_29Bit_GARVIDEX423.ReplaceNamesValues = "1,1"

            Configuration.CAN_CMD.ConfigObjectCANXmit_GARVIDEX423.CommandString = "7x 04 0<Channel_5> 0<Buffer_5> 0<BufferEnXmitRcv_5>"  'GARVIDEX423 - not needed for GARVIDEX853  ''Receive Buffer to Host ''cc = Channel/Can number (Channel 0, 1, 2, 3 ) ee = Received Buffer number for Can Channel (Buffers 0 to 4) gg = Assigned Receive Queue (Configured for Queue 0)   cmd = 0x04  ctl or channel = xxcc  ident = 00eeaagg  'aa = '(Rcv +XToHost 1) 11 bit FID  'aa = '(Rcv +XToHost 3) 29 bit FID  'aa = '(Rcv +XNoHost 5) 11 bit FID  'aa = '(Rcv +XNoHost 7) 29 bit FID  ''Transmit Buffer no on Host (to GARVIDEX) ''cc = Channel/Can number (Channel 0, 1, 2, 3 ) ee = Xmit Buffer number for Can Channel (Buffers 0 to 4) gg = Assigned Transmit Queue (Configured for Queue 0)   cmd = 0x04  ctl or channel = xxcc  ident = 00eeaagg  'aa = '(Rcv +XNoHost 1) 11 bit FID  'aa = '(Rcv +XNoHost 3) 29 bit FID 
            Configuration.CAN_CMD.ConfigObjectCANXmit_GARVIDEX423.CommandType = CommandTypes._String
            Configuration.CAN_CMD.ConfigObjectCANXmit_GARVIDEX423.ModelTypes = "GARVIDEX423"
            Configuration.CAN_CMD.ConfigObjectCANXmit_GARVIDEX423.ReplaceNames = "<Buffer_5>,<BufferEnXmitRcv_5>"
            ' Buffer 2 here is the same number that GARVIDEX423BufferXmitBufferObjectCAN0 and CAN1
            ' default to near the top of this routine.
            Configuration.CAN_CMD.ConfigObjectCANXmit_GARVIDEX423.ReplaceNamesValues = "2,2"

            ' Rate codes are not ordered by speed: 01 is 1000K, 02 is 500K, 03 is 250K, 04 is
            ' 125K, 0A is 33K and 0B is 83K. A code cannot be worked out from its rate, so copy it
            ' from this table. The port-2/3 entries above use the same codes.
            Configuration.CAN_CMD.BAUD_33K.CommandString = "7x 0A <Channel1> 0A" 'GARVIDEX423/GARVIDEX853: ccc = Channel/Can number (Channel 0, 1, 2, 3 or S ) ( cc = 0A GARVIDEX423,  0C GARVIDEX853  (33kb)) ( cmd = 0x0A ctl&0x03 = 0A (33kb) '' p0 = baud rate parameter index 0, 1 )
            Configuration.CAN_CMD.BAUD_33K.CommandType = CommandTypes._String
            Configuration.CAN_CMD.BAUD_33K.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
            Configuration.CAN_CMD.BAUD_33K.ReplaceNames = ""
            Configuration.CAN_CMD.BAUD_33K.ReplaceNamesValues = ""

            Configuration.CAN_CMD.BAUD_83K.CommandString = "7x 0A <Channel1> 0B" 'GARVIDEX423/GARVIDEX853: ccc = Channel/Can number (Channel 0, 1, 2, 3 or S ) ( cc = 0A GARVIDEX423,  0C GARVIDEX853 (83kb)) (cmd = 0x0A ctl&0x03 = 0B (83kb) '' p0 = baud rate parameter index 0, 1 )
            Configuration.CAN_CMD.BAUD_83K.CommandType = CommandTypes._String
            Configuration.CAN_CMD.BAUD_83K.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
            Configuration.CAN_CMD.BAUD_83K.ReplaceNames = ""
            Configuration.CAN_CMD.BAUD_83K.ReplaceNamesValues = ""

            Configuration.CAN_CMD.BAUD_125K.CommandString = "7x 0A <Channel1> 04" 'GARVIDEX423/GARVIDEX853: ccc = Channel/Can number (Channel 0, 1, 2, 3 or S ) ( cc = 0A GARVIDEX423,  0C GARVIDEX853 (125kb)) (cmd = 0x0A ctl&0x03 = 04 (125 kb)
            Configuration.CAN_CMD.BAUD_125K.CommandType = CommandTypes._String
            Configuration.CAN_CMD.BAUD_125K.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
            Configuration.CAN_CMD.BAUD_125K.ReplaceNames = ""
            Configuration.CAN_CMD.BAUD_125K.ReplaceNamesValues = ""

            Configuration.CAN_CMD.BAUD_250K.CommandString = "7x 0A <Channel1> 03" 'GARVIDEX423/GARVIDEX853:ccc = Channel/Can number (Channel 0, 1, 2, 3 or S ) ( cc = 0A GARVIDEX423,  0C GARVIDEX853 (250kb)) (cmd = 0x0A ctl&0x03 = 03 (250kb) 
            Configuration.CAN_CMD.BAUD_250K.CommandType = CommandTypes._String
            Configuration.CAN_CMD.BAUD_250K.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
            Configuration.CAN_CMD.BAUD_250K.ReplaceNames = ""
            Configuration.CAN_CMD.BAUD_250K.ReplaceNamesValues = ""

            Configuration.CAN_CMD.BAUD_500K.CommandString = "7x 0A <Channel1> 02" 'GARVIDEX423/GARVIDEX853: ccc = Channel/Can number (Channel 0, 1, 2, 3 or S ) ( cc = 0A GARVIDEX423,  0C GARVIDEX853 (500kb)) (cmd = 0x0A ctl&0x03 = 02 (500kb)
            Configuration.CAN_CMD.BAUD_500K.CommandType = CommandTypes._String
            Configuration.CAN_CMD.BAUD_500K.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
            Configuration.CAN_CMD.BAUD_500K.ReplaceNames = ""
            Configuration.CAN_CMD.BAUD_500K.ReplaceNamesValues = ""

            Configuration.CAN_CMD.BAUD_1000K.CommandString = "7x 0A <Channel1> 01" 'GARVIDEX423/GARVIDEX853: ( ccc = Channel/Can number (Channel 0, 1, 2, 3 or S ) ( cc = 0A GARVIDEX423,  0C GARVIDEX853 (1000kb) fixed speeds ) (cmd = 0x0A ctl&0x03 = 01 (1000kb)
            Configuration.CAN_CMD.BAUD_1000K.CommandType = CommandTypes._String
            Configuration.CAN_CMD.BAUD_1000K.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
            Configuration.CAN_CMD.BAUD_1000K.ReplaceNames = ""
            Configuration.CAN_CMD.BAUD_1000K.ReplaceNamesValues = ""

            Configuration.CAN_CMD.NormalOp.CommandString = "7x 11 <Channel1> 01" 'GARVIDEX423/GARVIDEX853: 'Notes ccc = Channel/Can number (Channel 0, 1, 2, 3 or S ) or (CAN Transceiver )
            Configuration.CAN_CMD.NormalOp.CommandType = CommandTypes._String
            Configuration.CAN_CMD.NormalOp.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
            Configuration.CAN_CMD.NormalOp.ReplaceNames = ""
            Configuration.CAN_CMD.NormalOp.ReplaceNamesValues = ""

            ' Across these four entries the last byte picks the single-wire mode: 00 sleep, 01
            ' high speed, 02 wakeup, 03 normal. There is no channel placeholder, so the string is
            ' the same whatever channel is in use.
            Configuration.CAN_CMD.SWCSleep.CommandString = "7x 12 00"  ''-	Set a single ended wire (ccc) to Sleep mode (SWC < HighVoltageWakeup), circuit disabled.
            Configuration.CAN_CMD.SWCSleep.CommandType = CommandTypes._String
            Configuration.CAN_CMD.SWCSleep.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
            Configuration.CAN_CMD.SWCSleep.ReplaceNames = ""
            Configuration.CAN_CMD.SWCSleep.ReplaceNamesValues = ""

            Configuration.CAN_CMD.SWCHighSpeed.CommandString = "7x 12 01"  ''-	Set a single ended wire to high speed mode
            Configuration.CAN_CMD.SWCHighSpeed.CommandType = CommandTypes._String
            Configuration.CAN_CMD.SWCHighSpeed.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
            Configuration.CAN_CMD.SWCHighSpeed.ReplaceNames = ""
            Configuration.CAN_CMD.SWCHighSpeed.ReplaceNamesValues = ""

            Configuration.CAN_CMD.SWCWakeup.CommandString = "7x 12 02"  ''-	Set a single ended wire to Wakeup mode (SWC < HighVoltageWakeup (Circuit Enabled)
            Configuration.CAN_CMD.SWCWakeup.CommandType = CommandTypes._String
            Configuration.CAN_CMD.SWCWakeup.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
            Configuration.CAN_CMD.SWCWakeup.ReplaceNames = ""
            Configuration.CAN_CMD.SWCWakeup.ReplaceNamesValues = ""

            Configuration.CAN_CMD.SWCNormal.CommandString = "7x 12 03"  ''-	Set a single ended wire to Normal mode (SWC > HighVoltageWakeup (Circuit Enabled))
            Configuration.CAN_CMD.SWCNormal.CommandType = CommandTypes._String
            Configuration.CAN_CMD.SWCNormal.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
            Configuration.CAN_CMD.SWCNormal.ReplaceNames = ""
            Configuration.CAN_CMD.SWCNormal.ReplaceNamesValues = ""

            ' The lead byte is a literal 72, not 7x, and the string has no placeholder. 01 selects
            ' single wire here and 02 selects two wire in the next entry.
            Configuration.CAN_CMD.CAN1PhysicalLayerSWC.CommandString = "72 45 01"  ''- Set Physical Layer to Single Wire Can Applies to Channel 1 Only
            Configuration.CAN_CMD.CAN1PhysicalLayerSWC.CommandType = CommandTypes._String
            Configuration.CAN_CMD.CAN1PhysicalLayerSWC.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
            Configuration.CAN_CMD.CAN1PhysicalLayerSWC.ReplaceNames = ""
            Configuration.CAN_CMD.CAN1PhysicalLayerSWC.ReplaceNamesValues = ""

            Configuration.CAN_CMD.CAN1PhysicalLayer2WC.CommandString = "72 45 02"  ''- Set Physical Layer to Two Wire Can Applies to Channel 1 Only
            Configuration.CAN_CMD.CAN1PhysicalLayer2WC.CommandType = CommandTypes._String
            Configuration.CAN_CMD.CAN1PhysicalLayer2WC.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
            Configuration.CAN_CMD.CAN1PhysicalLayer2WC.ReplaceNames = ""
            Configuration.CAN_CMD.CAN1PhysicalLayer2WC.ReplaceNamesValues = ""

            ' Both transceiver entries start with a literal 73; only the last byte changes, 00
            ' here and 01 in the enabled entry.
            Configuration.CAN_CMD.CAN2WTransceiverOperationalStatusDisabled.CommandString = "73 13 <Channel1> 00"  ''Two-wire transceiver operational status Applies to Channel 1-3 Only  01=Operational  02=Not Operational (default)  cmd = 0x13  ctl = channel 00 (Channel 0) 01 (Channel 1) ident = 01 (enable), 00(disable)
            Configuration.CAN_CMD.CAN2WTransceiverOperationalStatusDisabled.CommandType = CommandTypes._String
            Configuration.CAN_CMD.CAN2WTransceiverOperationalStatusDisabled.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
            Configuration.CAN_CMD.CAN2WTransceiverOperationalStatusDisabled.ReplaceNames = ""
            Configuration.CAN_CMD.CAN2WTransceiverOperationalStatusDisabled.ReplaceNamesValues = ""

            Configuration.CAN_CMD.CAN2WTransceiverOperationalStatusEnabled.CommandString = "73 13 <Channel1> 01"  ''Two-wire transceiver operational status Applies to Channel 1-3 Only  01=Operational  02=Not Operational (default)  cmd = 0x13  ctl = channel 00 (Channel 0) 01 (Channel 1) ident = 01 (enable), 00(disable)
            Configuration.CAN_CMD.CAN2WTransceiverOperationalStatusEnabled.CommandType = CommandTypes._String
            Configuration.CAN_CMD.CAN2WTransceiverOperationalStatusEnabled.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
            Configuration.CAN_CMD.CAN2WTransceiverOperationalStatusEnabled.ReplaceNames = ""
            Configuration.CAN_CMD.CAN2WTransceiverOperationalStatusEnabled.ReplaceNamesValues = ""

            Configuration.CAN_CMD.PeriodicEnable.CommandString = "7x 1A 0<Channel_5> <PeriodicMsgNo1> <PeriodicMode1>"  'GARVIDEX423 : ccc = Channel/Can number (Channel 1, 2, 3, 4 ) ( Also applies to CAN Channel 0 for Data received group 1 ) dd = periodic msg number 00 to 0E Mode =  0 Disable  1 Enable 'GARVIDEX843 and GARVIDEX853''PeriodicIntervalCount1 = periodic interval/16 = number of 16ms intervals Mode =  0 Disable  1 Enable 'GARVIDEX423 only ''PeriodicIntervalCount2 = periodic interval/16 = number of 16ms intervals (FF=disabled)
            Configuration.CAN_CMD.PeriodicEnable.CommandType = CommandTypes._String
            Configuration.CAN_CMD.PeriodicEnable.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
            Configuration.CAN_CMD.PeriodicEnable.ReplaceNames = "<PeriodicMsgNo1>,<PeriodicMode1>"
            Configuration.CAN_CMD.PeriodicEnable.ReplaceNamesValues = ""
            'Enable Periodic Messages ''GARVIDEX843 and GARVIDEX853 Mode =  0 Disable  1 Enable 'GARVIDEX423 only

            Configuration.CAN_CMD.DisableAllPeriodics.CommandString = "7x 1C 00 <Channel1>"  'GARVIDEX423 : ' ccc = Channel/Can number (Channel 0, 1, 2, 3 ) ident = 00 Disable all periodic messages on the CAN Channel
            Configuration.CAN_CMD.DisableAllPeriodics.CommandType = CommandTypes._String
            Configuration.CAN_CMD.DisableAllPeriodics.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
            Configuration.CAN_CMD.DisableAllPeriodics.ReplaceNames = ""
            Configuration.CAN_CMD.DisableAllPeriodics.ReplaceNamesValues = ""
            ' Here the 00/01 flag comes before the channel, the reverse of the entries where the
            ' channel follows the command byte. 01 enables all periodics on the channel and 00 in
            ' the entry above disables them.
            Configuration.CAN_CMD.EnableAllPeriodics.CommandString = "7x 1C 01 <Channel1>"  'GARVIDEX423 : ' ccc = Channel/Can number (Channel 0, 1, 2, 3 ) ident = 00 Disable all periodic messages on the CAN Channel ident = 01 Enable all periodic messages on the CAN Channel
            Configuration.CAN_CMD.EnableAllPeriodics.CommandType = CommandTypes._String
            Configuration.CAN_CMD.EnableAllPeriodics.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
            Configuration.CAN_CMD.EnableAllPeriodics.ReplaceNames = ""
            Configuration.CAN_CMD.EnableAllPeriodics.ReplaceNamesValues = ""

            ' The command string is only the placeholder, so the whole eight-byte frame comes from
            ' ReplaceNamesValues. To change the frame, edit that value, not the string.
            Configuration.CAN_CMD.RcvFlowControlMsg.CommandString = "<FlowControlMsg8>"
            Configuration.CAN_CMD.RcvFlowControlMsg.CommandType = CommandTypes._String
            Configuration.CAN_CMD.RcvFlowControlMsg.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
            Configuration.CAN_CMD.RcvFlowControlMsg.ReplaceNames = "<FlowControlMsg8>"
            Configuration.CAN_CMD.RcvFlowControlMsg.ReplaceNamesValues = "30 00 0A 00 00 00 00 00"

            ' Same pattern as the flow-control message: the padding byte lives entirely in
            ' ReplaceNamesValues.
            Configuration.CAN_CMD.PaddingByte.CommandString = "<PaddingByte1>"
            Configuration.CAN_CMD.PaddingByte.CommandType = CommandTypes._String
            Configuration.CAN_CMD.PaddingByte.ModelTypes = "GARVIDEX843,GARVIDEX853,GARVIDEX423"
            Configuration.CAN_CMD.PaddingByte.ReplaceNames = "<PaddingByte1>"
            Configuration.CAN_CMD.PaddingByte.ReplaceNamesValues = "00"

            'initialize CAN responses table
            Configuration.CAN_RES.ACK.CommandString = "02 <Channel1> 01"  'GARVIDEX423 : cmd = 0x02  ctl = channel  ident = command ''ccc = Channel/Can number (Channel 0, 1, 2, 3 )  ccc = Channel/Can number (Channel 0, 1, 2, 3, SL543 ) '' ccc = S;Data received  ( ccc = S;Data received, ccc = Channel/Can number (Channel 0, 1, 2, 3 ) 
            Configuration.CAN_RES.ACK.CommandType = CommandTypes._String
            Configuration.CAN_RES.ACK.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
            Configuration.CAN_RES.ACK.ReplaceNames = ""
            Configuration.CAN_RES.ACK.ReplaceNamesValues = ""

            Configuration.CAN_RES.Mode.CommandString = "91 10" '''G.Packet(0x91, 0x10) 'mode
            Configuration.CAN_RES.Mode.CommandType = CommandTypes._String
            Configuration.CAN_RES.Mode.ModelTypes = "GARVIDEX853"
            Configuration.CAN_RES.Mode.ReplaceNames = ""
            Configuration.CAN_RES.Mode.ReplaceNamesValues = ""

            'initialize LIN commands table
            Configuration.LIN_CMD.BAUD_2400_GARVIDEX853_Channel5.CommandString = "5x 50 01"  ''ccc = Channel/Can number (Channel 7, 8, 9, 10 (not all channels available) GARVIDEX853 only)  cmd = 5x  ctl  bit0-2 = channel  bit 3- 1= set user baud rate ident = command ( xx = 01 (2400BR) '( xx=02 (9600BR) ( xx=03 (19200BR) ( xx=04 (User defined baud rate) 
            Configuration.LIN_CMD.BAUD_2400_GARVIDEX853_Channel5.CommandType = CommandTypes._String
            Configuration.LIN_CMD.BAUD_2400_GARVIDEX853_Channel5.ModelTypes = "GARVIDEX843 , GARVIDEX853"
            Configuration.LIN_CMD.BAUD_2400_GARVIDEX853_Channel5.ReplaceNames = ""
            Configuration.LIN_CMD.BAUD_2400_GARVIDEX853_Channel5.ReplaceNamesValues = ""

            Configuration.LIN_CMD.BAUD_9600_GARVIDEX853_Channel5.CommandString = "5x 50 02"  ''ccc = Channel/Can number (Channel 7, 8, 9, 10 (not all channels available) GARVIDEX853 only)  cmd = 5x  ctl  bit0-2 = channel  bit 3- 1= set user baud rate ident = command ( xx = 01 (2400BR) '( xx=02 (9600BR) ( xx=03 (19200BR) ( xx=04 (User defined baud rate) 
            Configuration.LIN_CMD.BAUD_9600_GARVIDEX853_Channel5.CommandType = CommandTypes._String
            Configuration.LIN_CMD.BAUD_9600_GARVIDEX853_Channel5.ModelTypes = "GARVIDEX843 , GARVIDEX853"
            Configuration.LIN_CMD.BAUD_9600_GARVIDEX853_Channel5.ReplaceNames = ""
            Configuration.LIN_CMD.BAUD_9600_GARVIDEX853_Channel5.ReplaceNamesValues = ""

            Configuration.LIN_CMD.BAUD_19200_GARVIDEX853_Channel5.CommandString = "5x 50 03"  ''ccc = Channel/Can number (Channel 7, 8, 9, 10 (not all channels available) GARVIDEX853 only)  cmd = 5x  ctl  bit0-2 = channel  bit 3- 1= set user baud rate ident = command ( xx = 01 (2400BR) '( xx=02 (9600BR) ( xx=03 (19200BR) ( xx=04 (User defined baud rate) 
            Configuration.LIN_CMD.BAUD_19200_GARVIDEX853_Channel5.CommandType = CommandTypes._String
            Configuration.LIN_CMD.BAUD_19200_GARVIDEX853_Channel5.ModelTypes = "GARVIDEX843 , GARVIDEX853"
            Configuration.LIN_CMD.BAUD_19200_GARVIDEX853_Channel5.ReplaceNames = ""
            Configuration.LIN_CMD.BAUD_19200_GARVIDEX853_Channel5.ReplaceNamesValues = ""

            Configuration.LIN_CMD.BAUD_USER_GARVIDEX853_Channel5.CommandString = "5x 50 04 <LINBaudDivisorLoad2>"
            Configuration.LIN_CMD.BAUD_USER_GARVIDEX853_Channel5.CommandType = CommandTypes._String
            Configuration.LIN_CMD.BAUD_USER_GARVIDEX853_Channel5.ModelTypes = "GARVIDEX843 , GARVIDEX853"
            Configuration.LIN_CMD.BAUD_USER_GARVIDEX853_Channel5.ReplaceNames = "<LINBaudDivisorLoad2>"
            Configuration.LIN_CMD.BAUD_USER_GARVIDEX853_Channel5.ReplaceNamesValues = ""

            Configuration.LIN_CMD.SetMaximumFrameTime_GARVIDEX853_Channel5.CommandString = "5x 52 <LIN_SetMaximumFrameTime1>"  ' '<FrameSlots1> timeout_slots = maximum frame time limit/200 us 'ccc = Channel/Can number (Channel 7, 8, 9, 10 (not all channels available) GARVIDEX853 only)  cmd = 5x  ctl = 52  bit0-2 = channel  bit 3- 1= set maximum frame time ident = command ( xx = 01 (2400BR) '( xx=02 (9600BR) ( xx=03 (19200BR) ( xx=04 (User defined baud rate) 
            Configuration.LIN_CMD.SetMaximumFrameTime_GARVIDEX853_Channel5.CommandType = CommandTypes._String
            Configuration.LIN_CMD.SetMaximumFrameTime_GARVIDEX853_Channel5.ModelTypes = "GARVIDEX843 , GARVIDEX853"
            Configuration.LIN_CMD.SetMaximumFrameTime_GARVIDEX853_Channel5.ReplaceNames = "<LIN_SetMaximumFrameTime1>"
            ' By the 200 us slot rule in the note, 2E is 46 slots, or 46 x 200 us = 9.2 ms.
            Configuration.LIN_CMD.SetMaximumFrameTime_GARVIDEX853_Channel5.ReplaceNamesValues = "2E"

            Configuration.LIN_CMD.SetP4time_GARVIDEX853_Channel5.CommandString = "5x 27 02"
            Configuration.LIN_CMD.SetP4time_GARVIDEX853_Channel5.CommandType = CommandTypes._String
            Configuration.LIN_CMD.SetP4time_GARVIDEX853_Channel5.ModelTypes = "GARVIDEX843 , GARVIDEX853"
            Configuration.LIN_CMD.SetP4time_GARVIDEX853_Channel5.ReplaceNames = ""
            Configuration.LIN_CMD.SetP4time_GARVIDEX853_Channel5.ReplaceNamesValues = ""

            Configuration.LIN_CMD.DisableReceiveIDbytePositioning_GARVIDEX853.CommandString = "5x 28 <Channel1> 00"
            Configuration.LIN_CMD.DisableReceiveIDbytePositioning_GARVIDEX853.CommandType = CommandTypes._String
            Configuration.LIN_CMD.DisableReceiveIDbytePositioning_GARVIDEX853.ModelTypes = "GARVIDEX843 , GARVIDEX853"
            Configuration.LIN_CMD.DisableReceiveIDbytePositioning_GARVIDEX853.ReplaceNames = ""
            Configuration.LIN_CMD.DisableReceiveIDbytePositioning_GARVIDEX853.ReplaceNamesValues = ""

            ' These are the same bytes as CAN_CMD.PeriodicGroup1Op_GARVIDEX853, but this copy also
            ' lists GARVIDEX423. Editing one entry does not change the other.
            Configuration.LIN_CMD.PeriodicGroup1Op_GARVIDEX853.CommandString = "7x 0C <Channel1> 01 01"  'GARVIDEX423 : ccc = Channel/Can number (Channel 1, 2, 3, 4 ) ( Also applies to CAN Channel 0 for Data received group 1 )   <Mode>  Mode =  0 Disable  1 Enable 'AND GARVIDEX853 Mode =  0 Disable  1 Enable 'GARVIDEX423 only ''PeriodicIntervalCount1 = periodic interval/16 = number of 16ms intervals Mode =  0 Disable  1 Enable 'GARVIDEX423 only FF=disabled  'GARVIDEX423 :''ccc = Channel/Can number (Channel 1, 2, 3, 4 ) ( Also applies to CAN Channel 0 for Data received group 1 )   <Mode>  ACK can be 0 = completes character 'transmission for second byte on the spi communication ' NACK (ack = 1) aborts the spi character transmit
            Configuration.LIN_CMD.PeriodicGroup1Op_GARVIDEX853.CommandType = CommandTypes._String
            Configuration.LIN_CMD.PeriodicGroup1Op_GARVIDEX853.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
            Configuration.LIN_CMD.PeriodicGroup1Op_GARVIDEX853.ReplaceNames = ""
            Configuration.LIN_CMD.PeriodicGroup1Op_GARVIDEX853.ReplaceNamesValues = ""

            Configuration.LIN_CMD.BAUD_2400_GARVIDEX423.CommandString = "5x 50 <Channel1> 01"  'GARVIDEX423 only: ''ccc = Channel/Can number (Channel , 1,2,3)  cmd = 5x  ctl = ccc bit0-2 = channel  bit 3- 1= Set user baud rate  ident = 01 (2400BR) ''BAUD_2400_13
            Configuration.LIN_CMD.BAUD_2400_GARVIDEX423.CommandType = CommandTypes._String
            Configuration.LIN_CMD.BAUD_2400_GARVIDEX423.ModelTypes = "GARVIDEX423"
            Configuration.LIN_CMD.BAUD_2400_GARVIDEX423.ReplaceNames = ""
            Configuration.LIN_CMD.BAUD_2400_GARVIDEX423.ReplaceNamesValues = ""

            Configuration.LIN_CMD.BAUD_9600_GARVIDEX423.CommandString = "5x 50 <Channel1> 02"  'GARVIDEX423 only: ''ccc = Channel/Can number (Channel , 1,2,3)  cmd = 5x  ctl = ccc bit0-2 = channel  bit 3- 1= Set user baud rate  ident = 02 (9600BR) ''BAUD_9600_14
            Configuration.LIN_CMD.BAUD_9600_GARVIDEX423.CommandType = CommandTypes._String
            Configuration.LIN_CMD.BAUD_9600_GARVIDEX423.ModelTypes = "GARVIDEX423"
            Configuration.LIN_CMD.BAUD_9600_GARVIDEX423.ReplaceNames = ""
            Configuration.LIN_CMD.BAUD_9600_GARVIDEX423.ReplaceNamesValues = ""

            Configuration.LIN_CMD.BAUD_19200_GARVIDEX423.CommandString = "5x 50 <Channel1> 03"  'GARVIDEX423 only: ''ccc = Channel/Can number (Channel , 1,2,3)  cmd = 5x  ctl = ccc bit0-2 = channel  bit 3- 1= Set user baud rate  ident = 03 (19200BR) ''BAUD_19200_15
            Configuration.LIN_CMD.BAUD_19200_GARVIDEX423.CommandType = CommandTypes._String
            Configuration.LIN_CMD.BAUD_19200_GARVIDEX423.ModelTypes = "GARVIDEX423"
            Configuration.LIN_CMD.BAUD_19200_GARVIDEX423.ReplaceNames = ""
            Configuration.LIN_CMD.BAUD_19200_GARVIDEX423.ReplaceNamesValues = ""

            Configuration.LIN_CMD.BAUD_USER_GARVIDEX423.CommandString = "5x 50 <Channel1> <LINBaudDivisorLoad2>"  'GARVIDEX423 only: ' '<FrameSlots1> timeout_slots = maximum frame time limit/200 us '''ccc = Channel/Can number (Channel , 1,2,3) ''kk kk = loader for baud rate divisor (Fbaud = 187.5 Kbaud / timeout_slots) ''Selected Channel PlID(1792 byte) 37.5k,9.6k,21 62.5k,10.4k,18 100k,6.52k,14 125k,5.2k,13 150k,4.34k,11 250k,2.6k,9 500k,1.3k,5 1M,650,3 cmd = 5x  ctl = ccc bit0-2 = channel  bit 3- 1= Set user baud rate  ident = n/a ''BAUD_USER_16
            Configuration.LIN_CMD.BAUD_USER_GARVIDEX423.CommandType = CommandTypes._String
            Configuration.LIN_CMD.BAUD_USER_GARVIDEX423.ModelTypes = "GARVIDEX423"
            Configuration.LIN_CMD.BAUD_USER_GARVIDEX423.ReplaceNames = "<LINBaudDivisorLoad2>"
            Configuration.LIN_CMD.BAUD_USER_GARVIDEX423.ReplaceNamesValues = ""

            Configuration.LIN_CMD.EnableLINOperations_GARVIDEX423.CommandString = "5x 69 <Channel1> 01"  'GARVIDEX423 : Send LIN ID for Read 'ccc = Channel/Can number (Channel Received) ( cmd = 5x ctl = ccc (Channel Recv) ident = 01) 'kk = USR defined baud rate loader value or fixed baud rate loader value increasing divisor increases time the bit stays in the write mode for the RECV commands cmd = 5x  ctl = ccc (Channel Received)  ident = Enable LIN Operations = 01 Disable LIN Operations =  00 cmd = 5x  ctl = 66  bit0-2 = channel  bit 3- 1= Read received LIN ID along with data into receive queue (ident= 01 yes , 00 no)  idenr=  legality_ident (Bit0) may be enabled only when Inform ID only byte is disabled.  illegality_ident (Bit1) may be enabled only when Inform ID only byte is disabled. ''EnableLINOperations_17
            Configuration.LIN_CMD.EnableLINOperations_GARVIDEX423.CommandType = CommandTypes._String
            Configuration.LIN_CMD.EnableLINOperations_GARVIDEX423.ModelTypes = "GARVIDEX423"
            Configuration.LIN_CMD.EnableLINOperations_GARVIDEX423.ReplaceNames = ""
            Configuration.LIN_CMD.EnableLINOperations_GARVIDEX423.ReplaceNamesValues = ""

            Configuration.LIN_CMD.EnableInformIDOnlyByte.CommandString = "5x 66 <Channel1> 01" 'GARVIDEX423 and GARVIDEX853: ''		ccc = Channel/Can number (Channel Received) ( cmd = 5x ctl = ccc (Channel Recv) ident = 01) ''kk = USR defined baud rate loader value or fixed baud rate loader value increasing divisor increases time the bit stays in the write mode for the RECV commands
            Configuration.LIN_CMD.EnableInformIDOnlyByte.CommandType = CommandTypes._String
            Configuration.LIN_CMD.EnableInformIDOnlyByte.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
            Configuration.LIN_CMD.EnableInformIDOnlyByte.ReplaceNames = ""
            Configuration.LIN_CMD.EnableInformIDOnlyByte.ReplaceNamesValues = ""

            Configuration.LIN_CMD.ChecksumType.CommandString = "5x 5A <Channel1> <LINCheckSumType1>" 'GARVIDEX423 and GARVIDEX853:''ccc = Channel/Can number (Channel , 1,2,3)  ' 'kk = USR defined baud rate loader value or fixed baud rate loader value ''increasing divisor increases time the bit stays in the write mode for the RECV commands ' ' cmd = 5x  ctl = ccc bit0-2 = channel  bit 3- 1= User or CRC defined cksum  ident= 01 (Enhanced Cksum) 00(Classic Cksum)   EnableLINOperations_18 ''LINCheckSumType = 02  loader change for user and cksum bit at offset 11
            Configuration.LIN_CMD.ChecksumType.CommandType = CommandTypes._String
            Configuration.LIN_CMD.ChecksumType.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
            Configuration.LIN_CMD.ChecksumType.ReplaceNames = "<LINCheckSumType1>"
            Configuration.LIN_CMD.ChecksumType.ReplaceNamesValues = "01"

            Configuration.LIN_CMD.SendRcvCksumToHost.CommandString = "5x 01 <Channel1> 01" 'GARVIDEX423 and GARVIDEX853: Not needed for CAN only linked to LIN ' Send Received Checksum to Host   'ccc = channel/can number (Channel , 1,2,3)  cmd = 5x  ctl = ccc (Channel Recv)  ident = 00 Disable 01 Enable - Default  cmd = 5x  ctl = ccc (Channel Recv)  ident = 00 Disable 01 Enable (Send LIN Received Checksum to Host)
            Configuration.LIN_CMD.SendRcvCksumToHost.CommandType = CommandTypes._String
            Configuration.LIN_CMD.SendRcvCksumToHost.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
            Configuration.LIN_CMD.SendRcvCksumToHost.ReplaceNames = ""
            Configuration.LIN_CMD.SendRcvCksumToHost.ReplaceNamesValues = ""

            Configuration.LIN_CMD.SetRcvBufferTimeout.CommandString = "5x 02 <Channel1> 03" '0xC2 in setup for rcv timeout 'GARVIDEX423 and GARVIDEX853: LIN likes this but still getting the update byte with 3 more bytes - din1 to din4 for each response to the lin update command
            Configuration.LIN_CMD.SetRcvBufferTimeout.CommandType = CommandTypes._String
            Configuration.LIN_CMD.SetRcvBufferTimeout.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
            Configuration.LIN_CMD.SetRcvBufferTimeout.ReplaceNames = ""
            Configuration.LIN_CMD.SetRcvBufferTimeout.ReplaceNamesValues = ""

            'initialize KLINE KLINE_CMD
            Configuration.KLINE_CMD.Mode.CommandString = "E1 DD"
            ' K-Line mode uses the same E1 lead byte as CAN_CMD.Mode_GARVIDEX853 (E1 99); only the
            ' second byte differs, and this entry lists GARVIDEX853 alone.
            Configuration.KLINE_CMD.Mode.CommandType = CommandTypes._String
            Configuration.KLINE_CMD.Mode.ModelTypes = "GARVIDEX853"
            Configuration.KLINE_CMD.Mode.ReplaceNames = ""
            Configuration.KLINE_CMD.Mode.ReplaceNamesValues = ""

            Configuration.KLINE_CMD.BaudRate.CommandString = "5x 03 <KLINE_BaudRate2>" 'ccc = Channel/Can number (Channel 11 is K-Line Receive Channel, Channel 12 is K-Line Transmit Channel) ( cmd = 5x ctl = ccc (Channel 11 is K-Line Receive Channel, Channel 12 is K-Line Transmit) Channel ) kk kk = fixed values supported for K-Line 5/9600,10800,8/33600,12500,80/62500,20000,160/125000, 40000 
            Configuration.KLINE_CMD.BaudRate.CommandType = CommandTypes._String
            Configuration.KLINE_CMD.BaudRate.ModelTypes = "GARVIDEX853"
            Configuration.KLINE_CMD.BaudRate.ReplaceNames = "<KLINE_BaudRate2>"
            Configuration.KLINE_CMD.BaudRate.ReplaceNamesValues = ""

            Configuration.KLINE_CMD.RcvBuffTimeoutCmd.CommandString = "5x 2B <KLINE_RcvBuffTimeoutCmd1>" 'ccc = Channel/Can number (Channel 11 is K-Line Receive Channel, Channel 12 is K-Line Transmit Channel) dddd = timeout value in milliseconds
            Configuration.KLINE_CMD.RcvBuffTimeoutCmd.CommandType = CommandTypes._String
            Configuration.KLINE_CMD.RcvBuffTimeoutCmd.ModelTypes = "GARVIDEX853"
            Configuration.KLINE_CMD.RcvBuffTimeoutCmd.ReplaceNames = "<KLINE_RcvBuffTimeoutCmd1>"
            ' The timeout is one hex byte: 17 is 23 decimal, the figure RcvBuffTimeoutms holds on
            ' the next line. For 40 ms the byte would be 28.
            Configuration.KLINE_CMD.RcvBuffTimeoutCmd.ReplaceNamesValues = "17"
            ' Nothing here ties this number to the 17 above, so changing one leaves the other at
            ' its old value.
            Configuration.KLINE_CMD.RcvBuffTimeoutms = 23

            Configuration.KLINE_CMD.XmitCKSumState.CommandString = "5x 19 00" 'GARVIDEX853: ccc = Channel/Can number (Channel 11 is K-Line Receive Channel, Channel 12 is K-Line Transmit Channel)  cmd = 5x  ctl = ccc (Channel 11 is K-Line Receive Channel, Channel 12 is K-Line Transmit)  ccc = Transmit checksum state (00 = Disabled, 01 = Enabled)
            Configuration.KLINE_CMD.XmitCKSumState.CommandType = CommandTypes._String
            Configuration.KLINE_CMD.XmitCKSumState.ModelTypes = "GARVIDEX853"
            Configuration.KLINE_CMD.XmitCKSumState.ReplaceNames = ""
            Configuration.KLINE_CMD.XmitCKSumState.ReplaceNamesValues = ""

            ' This string has no channel placeholder and shares the command byte 01 with
            ' LIN_CMD.SendRcvCksumToHost, which does carry <Channel1>.
            Configuration.KLINE_CMD.RcvrCKSumState.CommandString = "5x 01 01" 'GARVIDEX853: ccc = Channel/Can number (Channel 11 is K-Line Receive Channel, Channel 12 is K-Line Transmit Channel)  cmd = 5x  ctl = ccc (Channel 11 is K-Line Receive Channel, Channel 12 is K-Line Transmit)  ccc = Receiver checksum state (00 = Disabled, 01 = Enabled)
            Configuration.KLINE_CMD.RcvrCKSumState.CommandType = CommandTypes._String
            Configuration.KLINE_CMD.RcvrCKSumState.ModelTypes = "GARVIDEX853"
            Configuration.KLINE_CMD.RcvrCKSumState.ReplaceNames = ""
            Configuration.KLINE_CMD.RcvrCKSumState.ReplaceNamesValues = ""

        End Sub

    End Structure

End Class
