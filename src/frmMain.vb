' Runs a satellite text chat window over an M10 modem on a numbered COM port. Start creates and
' resets the modem, then satTimer waits 10 seconds in the Rebooting state before it flushes the
' modem, enables the send controls and starts the packet and status timers. packetTimer polls for
' incoming packets, acknowledges them and parses status reports or SCT messages into the labels
' and log. statusTimer keeps requesting status packets, and their replies arrive through
' packetTimer. Send wraps the typed address in a one-entry distribution list.
Imports System
Imports System.Threading

Public Class frmMain

    Private sat As M10_API.M10Satellite     ' the satellite modem
    Private state As TIMER_STATE ' the current state of the timer

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DisableInterface() ' Disable interface until the modem is detected
    End Sub

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Dim port As Integer
        If Integer.TryParse(txtPort.Text, port) Then
            ConfigureModem(port) ' Configure the modem on the com port
        Else
            lblStatus.Text = "Enter the COM port number."
        End If
    End Sub

    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        ' The send controls are enabled only from satTimer's Rebooting branch, so sat has already
        ' been created by the time this runs.
        Dim dl(0 To 0) As M10_API.EMAIL_ADDRESS

        dl(0).address = txtAddress.Text
        dl(0).isSpeedDial = 0
        dl(0).type = M10_API.ADDRESS_TYPE.ADDR_TO

        sat.SendMessage(0, False, M10_API.ACK_LEVEL.DELIVERY_RCPNT, _
            M10_API.PRIORITY_LEVEL.NORMAL, _
            M10_API.MESSAGE_BODY_TYPE.IA5TEXT, _
            M10_API.DATA_TYPE.IA5_DATA, _
            dl, "", txtMsg.Text)

        txtLog.Text += "Me: " + txtMsg.Text + vbCrLf
        txtLog.SelectionStart = txtLog.TextLength
        txtLog.ScrollToCaret()

        txtMsg.Text = ""
    End Sub

    Private Sub satTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles satTimer.Tick
        ' Only the Rebooting state does anything here, and it turns the timer off, so this acts as
        ' a one-shot delay after Reset.
        Select Case state
            Case TIMER_STATE.Rebooting

                state = TIMER_STATE.Idle
                satTimer.Enabled = False
                lblStatus.Text = "No Satellite, Modem is idle."
                ' Flushing comes before the packet timer starts, so polling begins only after the
                ' flush.
                sat.Flush()
                EnableInterface()
                packetTimer.Enabled = True
                statusTimer.Enabled = True
        End Select
    End Sub

    Private Sub packetTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles packetTimer.Tick
        ' A new array is zero-filled, so the null-terminated scans in the parsers stop at the
        ' unused area after the packet data.
        Dim buff(0 To 10000) As Byte
        Dim pType As M10_API.PACKET_TYPES
        Dim rc As Integer
        Dim len As Integer = buff.Length

        rc = sat.GetNextPacket(buff, len, pType)
        ' Only a return code of 0 is processed; any other code leaves the packet unacknowledged
        ' and unparsed.
        If (rc = 0) Then
            ' Every retrieved packet is acknowledged except link-level acks themselves, before it
            ' is dispatched.
            If (pType <> M10_API.PACKET_TYPES.LINK_LEVEL_ACK) Then
                sat.SendLinkLevelAck(M10_API.LLASTATUS_CODE.LLA_NO_ERROR)
            End If

            Select Case (pType)
                Case M10_API.PACKET_TYPES.STATUS
                    ParseStatusPacket(buff)
                Case M10_API.PACKET_TYPES.SCT_MESSAGE
                    ParseSCTMessage(buff)
            End Select
        End If

    End Sub

    Private Sub statusTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles statusTimer.Tick
        ' The reply is not read here; it comes back later as a STATUS packet and is handled in
        ' packetTimer_Tick.
        sat.SendCommunicationsCommand(0, M10_API.CCTYPE_CODE.REQ_STATUS_PACKET, 0)
    End Sub

    Public Sub ConfigureModem(ByVal com_port_num As Integer)

        ' Initialize internals.
        sat = Nothing
        ' A second call goes through Idle and then Rebooting again, which restarts the 10-second
        ' wait.
        state = TIMER_STATE.Idle

        sat = New M10_API.M10Satellite(com_port_num)

        ' Reset the modem.
        sat.Reset()

        ' Change states to rebooting
        state = TIMER_STATE.Rebooting
        satTimer.Interval = 10000
        lblStatus.Text = " No Satellite, Modem is rebooting..."
        satTimer.Enabled = True
        DisableInterface()
    End Sub

    Private Sub DisableInterface()
        btnSend.Enabled = False
        txtLog.Enabled = False
        txtMsg.Enabled = False
    End Sub

    Private Sub EnableInterface()
        btnSend.Enabled = True
        txtLog.Enabled = True
        txtMsg.Enabled = True
    End Sub

    Private Sub ParseSCTMessage(ByRef buff() As Byte)

        ' Header fields sit at fixed offsets 4 to 8, and the variable fields start at offset 9.
        Dim type As Integer = buff(4) ' 0x1 User data message 0x3 - Time Only; DRAM and AIM
        Dim subport As Integer = buff(5)
        Dim subject As Integer = buff(6)
        Dim serviceProfile As Integer = buff(7)
        Dim origin_length As Integer = buff(8)
        Dim dataBegin As Integer = 9 '(+ sent from MHA) originator field, subject field,
        Dim dataEnd As Integer = 9
        Dim originstr As String = ""
        Dim bodystr As String = ""

        ' Read the Originator name
        If (origin_length > 0) Then
            While (dataEnd < buff.Length And buff(dataEnd) <> 0)
                dataEnd += 1
            End While
            ' For example, with "AB" at offsets 9 and 10 and a zero at 11, originstr is "AB" and
            ' dataBegin moves to 12, just past the terminator.
            originstr = System.Text.Encoding.ASCII.GetString(buff, dataBegin, dataEnd - dataBegin)
            dataEnd += 1
            dataBegin = dataEnd
        End If

        ' Ignore the Subject
        If (subject > 0) Then
            ' This stops on the subject's terminator instead of past it, and the +1 below then
            ' steps over it.
            While (dataBegin < buff.Length And buff(dataBegin) <> 0)
                dataBegin += 1
            End While
        End If

        ' Read the Message body
        If (serviceProfile = M10_API.MESSAGE_BODY_TYPE.IA5TEXT Or serviceProfile = M10_API.MESSAGE_BODY_TYPE.EXTERNALLY_DEFINED) Then
            ' For body types 0 and 15, one more byte is skipped before the body begins.
            dataBegin += 1
        End If
        dataEnd = dataBegin
        While (dataEnd < buff.Length - 2 And buff(dataEnd) <> 0)
            dataEnd += 1
        End While
        ' Two bytes before the terminator are left out. For example, a body starting at 13 with a
        ' zero at 18 gives a length of 3, so only offsets 13 to 15 are read.
        Dim bodyLength As Integer = dataEnd - dataBegin - 2
        If (dataBegin >= 0 And bodyLength > 0 And dataBegin + bodyLength <= buff.Length) Then
            bodystr = System.Text.Encoding.ASCII.GetString(buff, dataBegin, bodyLength)
        End If

        txtLog.Text += originstr + ": " + bodystr + vbCrLf
    End Sub

    Private Sub ParseStatusPacket(ByRef buff() As Byte)

        ' Parse satellite count
        If buff(8) > 0 Then
            lblStatus.Text = "Satellite" + buff(8).ToString + " in view. "
        Else
            lblStatus.Text = "No Satellite. "
        End If

        ' Offset 5 holds the modem state. A value matching none of these cases adds nothing after
        ' the satellite text.
        Select Case buff(5)
            Case M10_API.SC_STATE_VAL.IDLE : lblStatus.Text += "Modem idle."
            Case M10_API.SC_STATE_VAL.SNDING_MSG : lblStatus.Text += "Modem sending message."
            Case M10_API.SC_STATE_VAL.SNDING_RPT : lblStatus.Text += "Modem sending a report."
            Case M10_API.SC_STATE_VAL.SNDING_GLBLGRM : lblStatus.Text += "Modem sending a global gram."
            Case M10_API.SC_STATE_VAL.RCVING_MSG : lblStatus.Text += "Modem receiving a message."
            Case M10_API.SC_STATE_VAL.RCVING_CMND : lblStatus.Text += "Modem receiving a command."
            Case M10_API.SC_STATE_VAL.RCVING_GLBLGRM : lblStatus.Text += "Modem receiving a globalgram."
            Case M10_API.SC_STATE_VAL.SELF_TEST : lblStatus.Text += "Modem performing a self test."
            Case M10_API.SC_STATE_VAL.LOCAL_LOOP_BACK : lblStatus.Text += "Modem performing a local loop back."
            Case M10_API.SC_STATE_VAL.GWY_LOOP_BACK : lblStatus.Text += "Modem performaing gatway loop back."
        End Select

        ' Parse message queue
        Dim status_len As Integer = 10 + (2 * buff(9))

        If (status_len + 1 < buff.Length) Then
            lblQueue.Text = "Queue: " + buff(status_len + 1).ToString + "snd " + buff(status_len).ToString + "rcv"
        End If
    End Sub
End Class

Public Enum TIMER_STATE
    Idle = 0
    Rebooting = 1
End Enum
