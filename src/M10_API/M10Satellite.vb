Namespace M10_API

''' <summary>
''' The modem on one COM port. Every call goes to m10apilib.dll with the handle from DLLSC_Init; the
''' packet sequence numbers and message reference numbers are kept here, each counting up from 1.
''' </summary>
Public Class M10Satellite

    Private hndl As IntPtr
    Private pkt_seq_num As Byte
    Private mha_ref_num As Byte

    Public Sub New(ByVal com_port_num As Integer)
        hndl = DLLSC_Init(com_port_num)
    End Sub

    Public Sub Reset()
        DLLSC_Reset(hndl)
    End Sub

    Public Sub Flush()
        DLLSC_Flush(hndl)
    End Sub

    ''' <summary>
    ''' bytes goes in as the capacity of buff and comes back as the packet's length; returns 0 when a
    ''' packet was read.
    ''' </summary>
    Public Function GetNextPacket(ByVal buff() As Byte, ByRef bytes As Integer, ByRef type As PACKET_TYPES) As Integer
        Return DLLSC_GetNextPacket(hndl, buff, bytes, type)
    End Function

    Public Function SendLinkLevelAck(ByVal status As LLASTATUS_CODE) As Integer
        Return DLLSC_sndLinkLevelAck(hndl, status)
    End Function

    Public Function SendCommunicationsCommand(ByVal gwy_id As Byte, ByVal type_code As CCTYPE_CODE, ByVal value As UInt32) As Integer
        Return DLLSC_sndCommunicationsCommand(hndl, CountUp(pkt_seq_num), type_code, value, gwy_id)
    End Function

    Public Function SendMessage(ByVal gwy_id As Byte, ByVal wait_for_poll As Boolean, ByVal ack_level As ACK_LEVEL, _
            ByVal priority As PRIORITY_LEVEL, ByVal msg_body_type As MESSAGE_BODY_TYPE, ByVal msg_data_type As DATA_TYPE, _
            ByVal address_list() As EMAIL_ADDRESS, ByVal subject As String, ByVal msg_body As String) As Integer
        Return DLLSC_sndMessage(hndl, CountUp(pkt_seq_num), gwy_id, wait_for_poll, ack_level, priority, msg_body_type, _
            msg_data_type, CountUp(mha_ref_num), address_list, address_list.Length, subject, subject.Length, msg_body, msg_body.Length)
    End Function

    ''' <summary>Counts number up by one, from 255 round to 0, and returns it.</summary>
    Private Shared Function CountUp(ByRef number As Byte) As Byte
        number = (number + 1) Mod 256
        Return number
    End Function

End Class

End Namespace
