Imports FarPoint.Win.Spread
Partial Public Class COMAVTControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Enables or disables the controls that send on the selected port. The port list itself stays
    ''' enabled, so that another port can be chosen.
    ''' </summary>
    Public Sub SetCOMEnDis(ByVal Enflg As Boolean)
        If Me.InvokeRequired Then
            Dim d As New dSetCOMEnDis(AddressOf SetCOMEnDis)
            Try
                Me.Invoke(d, New Object() {Enflg})
            Catch ex As Exception
            End Try
        Else
            For Each SendControl As Control In New Control() {btnSend, tbSendID, tbSendMessage, tbRcvID, cbDiagnosticCOMMsg, BtnAdd, BtnRemove,
                    cbXmitObjectNumber, tbXmitFlowPacket, cbRcvExpectMF, cbAVTISO15765, cbCANFD, cbHigh_NormalSpeed}
                SendControl.Enabled = Enflg
            Next
            ' A CAN port shows its own frame options: its transmit object number and ISO15765 mode as
            ' stored, and CAN FD only on the GARVIDEX423's ports 2 and 3.
            Dim PortIdx As Integer = Configuration.FoundAVTCANPortIdx
            If Enflg AndAlso PortIdx >= 0 AndAlso PortIdx <= 3 Then
                With ClassGARVIDEX.Configuration
                    cbXmitObjectNumber.SelectedIndex = {.GARVIDEX423BufferXmitBufferObjectCAN0, .GARVIDEX423BufferXmitBufferObjectCAN1, .GARVIDEX423BufferXmitBufferObjectCAN2, .GARVIDEX423BufferXmitBufferObjectCAN3}(PortIdx)
                    cbAVTISO15765.Checked = {.ISO15765CAN0, .ISO15765CAN1, .ISO15765CAN2, .ISO15765CAN3}(PortIdx).Type = ClassGARVIDEX.ConfigurationStruct.ISO15765CANStruct.Mode15765Types.GARVIDEX
                    cbCANFD.Visible = .GARVIDEXModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 AndAlso PortIdx >= 2
                End With
            Else
                cbCANFD.Visible = False
            End If
            cbHigh_NormalSpeed.Visible = cbCANFD.Visible AndAlso cbCANFD.Checked
        End If
    End Sub

    ''' <summary>
    ''' The traffic grid takes its columns from the first device's traffic log header, whose fields 2
    ''' (DUTIdx), 4 (Port Name) and 5 (Xmit/Rcv) DisplayCOMSpreadRowText reads.
    ''' </summary>
    Public Sub FormatDisplayCOMSpreadSpreadSheet()
        If Me.InvokeRequired Then
            Dim d As New dFormatDisplayCOMSpreadSpreadSheet(AddressOf FormatDisplayCOMSpreadSpreadSheet)
            Try
                Me.Invoke(d, New Object() {})
            Catch ex As Exception
            End Try
        Else
            Dim STYLE As StyleInfo
            Dim TextCellType0 As New FarPoint.Win.Spread.CellType.TextCellType
            Dim HeaderLabels As String()
            Try
                If ClassGARVIDEX.Configuration.GARVIDEXCnt = 0 OrElse IsNothing(ClassGARVIDEX.Configuration.GARVIDEX(0, 0).COMHandler) Then
                    HeaderLabels = "Date,Time,DUTIdx,GARVIDEXOffsetOfDUTIdx,Port Name,Xmit/Rcv,ID (PID),EDL,BRS,D0,D1,D2,D3,D4,D5,D6,D7".Split(","c)
                Else
                    HeaderLabels = ClassGARVIDEX.Configuration.GARVIDEX(0, 0).COMHandler.HeaderCOMLog.Split(","c)
                End If
                With DisplayCOMSpread.Sheets(0)
                    .FrozenRowCount = 0
                    .FrozenColumnCount = 0
                    .ColumnCount = HeaderLabels.Length
                    .RowCount = 0
                    STYLE = .GetStyleInfo(-1, -1)
                    STYLE.Font = New System.Drawing.Font("MS Sans Serif", 8, FontStyle.Regular)
                    .SetStyleInfo(-1, -1, STYLE)
                    .ColumnHeaderRowCount = 1
                    .ColumnHeader.Visible = True
                    .ColumnHeader.Rows(0).Height = DisplayCOMSpreadRowHeight * 2
                    For i As Integer = 0 To HeaderLabels.Length - 1
                        .ColumnHeader.Columns(i).Label = HeaderLabels(i)
                        .ColumnHeader.Columns(i).Font = STYLE.Font
                        .ColumnHeader.Columns(i).BackColor = TesterParameters.ControlDark
                        ' Date and Time 80, the indexes hidden, Port Name and ID 70, Xmit/Rcv 50,
                        ' EDL and BRS hidden, each data byte 30.
                        .Columns(i).Width = If(i <= 1, 80, If(i <= 3, 0, If(i = 4 OrElse i = 6, 70, If(i = 5, 50, If(i <= 8, 0, 30)))))
                        .Columns(i).Locked = False
                        .Columns(i).CellType = TextCellType0
                    Next
                End With
            Catch ex As Exception
            End Try
        End If
    End Sub
End Class
