' Binds exports of the native m10apilib.dll as managed calls: Init turns a COM port number into an
' IntPtr handle, which every send, packet-reading, reset, flush and DeInit declaration here takes
' as its first argument.
Namespace M10_API

Module m10DLL

    Declare Function DLLSC_Init Lib "m10apilib.dll" (ByVal com_port_num As Short) As IntPtr
    Declare Sub DLLSC_DeInit Lib "m10apilib.dll" (ByVal hndl As IntPtr)

    Declare Function DLLSC_sndLinkLevelAck Lib "m10apilib.dll" (ByVal hndl As IntPtr, ByVal status As LLASTATUS_CODE) As Integer
    Declare Function DLLSC_sndCommunicationsCommand Lib "m10apilib.dll" (ByVal hndl As IntPtr, ByVal pkt_seq_num As Byte, ByVal type_code As CCTYPE_CODE, ByVal value As UInt32, ByVal gwy_id As Byte) As Integer
    ''' <summary>
    ''' Declare marshals these Strings as ANSI by default, and the library receives the subject,
    ''' body and address counts as separate arguments, so the caller must supply each one.
    ''' </summary>
    Declare Function DLLSC_sndMessage Lib "m10apilib.dll" (ByVal hndl As IntPtr, ByVal pkt_seq_num As Byte, ByVal gwy_id As Byte, ByVal wait_for_poll As Boolean, ByVal ack_level As ACK_LEVEL, ByVal priority As PRIORITY_LEVEL, ByVal msg_body_type As MESSAGE_BODY_TYPE, ByVal msg_data_type As DATA_TYPE, ByVal mha_ref_num As Byte, ByVal address_list() As EMAIL_ADDRESS, ByVal address_count As Byte, ByVal subject As String, ByVal subject_length As Integer, ByVal msg_body As String, ByVal body_length As Integer) As Integer
    Declare Function DLLSC_sndGetParameter Lib "m10apilib.dll" (ByVal hndl As IntPtr, ByVal pkt_seq_num As Byte, ByVal parameter_num As SC_PARAMETERS) As Integer

    ''' <summary>
    ''' The bytes and type arguments are ByRef, so the library writes them back into the caller's
    ''' variables.
    ''' </summary>
    Declare Function DLLSC_GetNextPacket Lib "m10apilib.dll" (ByVal hndl As IntPtr, ByVal buff() As Byte, ByRef bytes As Integer, ByRef type As PACKET_TYPES) As Integer
    Declare Sub DLLSC_Reset Lib "m10apilib.dll" (ByVal hndl As IntPtr)
    Declare Sub DLLSC_Flush Lib "m10apilib.dll" (ByVal hndl As IntPtr)

End Module

End Namespace
