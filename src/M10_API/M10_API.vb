' Declares the structure and numeric code enums that the form passes to M10Satellite calls and
' compares against received packet bytes. EMAIL_ADDRESS entries make up the distribution list
' given to SendMessage. The enums name acknowledgment levels, address kinds, command codes, data
' and body types, and link-level ack statuses.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Namespace M10_API
Public Structure EMAIL_ADDRESS
    ''' <summary>
    ''' The address is held inline in a fixed 50-character field when the structure is marshaled.
    ''' </summary>
    <MarshalAsAttribute(UnmanagedType.ByValTStr, SizeConst:=50)> _
    Public address As String
    Public type As ADDRESS_TYPE
    Public isSpeedDial As Byte
End Structure

Public Enum ACK_LEVEL
    NO_ACK = 0
    ONLY_NON_DELIVERY_GWY
    DELIVERY_GWY
    ONLY_NON_DELIVERY_RCPNT
    DELIVERY_RCPNT
End Enum

Public Enum ACK_ORIGIN
    SATELLITE = 0
    GATEWAY
    RECIPIENT
    SC_ABNORMAL
End Enum

Public Enum ADDRESS_TYPE
    ADDR_TO = 0
    ''' <summary>
    ''' CC and BCC take explicit codes 144 and 128 instead of continuing on from ADDR_TO's 0.
    ''' </summary>
    ADDR_CC = 144
    ADDR_BCC = 128
End Enum

Public Enum CCTYPE_CODE
    REQ_SCT_MSGS_GWY = 0
    REQ_SCT_MSGS_GWY_150
    REQ_GLOBALGRAMS_SAT
    REQ_OR_IND_ADD
    REQ_SCO_BY_MHA_REF
    REQ_SCO_BY_GWY_REF
    REQ_SCT_SUBJECTS_IN_GWY
    REQ_SCT_MSG_BY_SUBJECT_ID
    DEL_SCT_MSG_BY_SUBJECT_ID
    REQ_GWY_REGISTRATION
    GENERIC_FUNC_1
    GENERIC_FUNC_2
    GENERIC_FUNC_3
    GENERIC_FUNC_4
    GENERIC_FUNC_5
    GENERIC_FUNC_6
    ''' <summary>
    ''' Counting up from REQ_SCT_MSGS_GWY at 0, this code is 16, and the form's statusTimer sends
    ''' it.
    ''' </summary>
    REQ_STATUS_PACKET
    CLEAR_ACTIVE_MESSAGE
    CLEAR_SCO_BY_MHA_REF
    CLEAR_SCO_ALL
    CLEAR_SCT_ALL
    TEST_SELF
    TEST_LOCAL_LOOP_BACK
    TEST_GWY_LOOP_BACK
    OFF_UNTIL_DTR
    OFF_FOR_TIME
    OFF_FOR_TIME_UNTIL_SAT
    SEND_POSITION_REPORT
    SEND_ORBITAL_ELEMENTS_AS_SCT
    NEXT_DOWNLINK
    PREPARE_SHUTDOWN

    ' ORBCOMM RESERVED CODES
    ORBCOMM_RESERVED_1
    ORBCOMM_RESERVED_2
    ORBCOMM_RESERVED_3
    ORBCOMM_RESERVED_4
    ORBCOMM_RESERVED_5
    ORBCOMM_RESERVED_6
    ORBCOMM_RESERVED_7
    ORBCOMM_RESERVED_8
    ORBCOMM_RESERVED_9
    ORBCOMM_RESERVED_10
    ORBCOMM_RESERVED_11
    ORBCOMM_RESERVED_12
    ORBCOMM_RESERVED_13
    ORBCOMM_RESERVED_14
    ORBCOMM_RESERVED_15
    ORBCOMM_RESERVED_16
    ORBCOMM_RESERVED_17
End Enum

Public Enum DATA_TYPE
    DATA_TYPE_NOT_DEFINED = 0
    ''' <summary>
    ''' Shares 0 with DATA_TYPE_NOT_DEFINED, so the two names compare equal.
    ''' </summary>
    TEXT_TO_FACSIMILE = 0
    TEXT_TO_VOICE = 1
    TEXT_TO_PREDEFINED_OR_ADDRESSES = 2
    DATE_ORIGINATOR_SUBJECT = 3
    SET_ORBITAL_ELEMENTS = 4
    IA5_DATA = 5
End Enum

Public Enum INDICATOR_VALUES
    SCT_NULL = 0
    ''' <summary>
    ''' Also 0, so USER_DEFINED_1 continues on from it at 1.
    ''' </summary>
    SCO_LOOP_BACK_TEST = 0
    USER_DEFINED_1
    USER_DEFINED_2
    USER_DEFINED_3
    USER_DEFINED_4
    USER_DEFINED_5
    USER_DEFINED_6
    USER_DEFINED_7
    USER_DEFINED_8
    SYSTEM_DEFINED_1
    SYSTEM_DEFINED_2
    SYSTEM_DEFINED_3
    SYSTEM_DEFINED_4
    SYSTEM_DEFINED_5
    SYSTEM_DEFINED_6
    SYSTEM_DEFINED_7
End Enum

Public Enum LLASTATUS_CODE
    ''' <summary>
    ''' Value 0, which the form sends to acknowledge each received packet other than a link-level
    ''' ack.
    ''' </summary>
    LLA_NO_ERROR
    LLA_BUFFER_UNAVAILABLE
    LLA_INVALID_CHECKSUM
    LLA_INVALID_PARAMETER
    LLA_QUEUE_FULL
    LLA_PACKET_ILL_FORMED
    LLA_UNRECOGNIZED_PACKET_TYPE
    LLA_DUPLICATE_SEQUENCE_NUMBER
End Enum

Public Enum MESSAGE_BODY_TYPE
    ''' <summary>
    ''' IA5TEXT is 0 and EXTERNALLY_DEFINED is 15, and the form checks the received profile byte
    ''' against only these two values.
    ''' </summary>
    IA5TEXT = 0
    NOT_USED_1
    VOICE
    G3_FACSIMILE
    G4_CLASS1_FACSIMILE
    TELETEXT
    VIDEOTEX
    NATIONALLY_DEFINED
    ENCRYPTED
    MESSAGE
    NOT_USED_2
    MIXED_MODE
    NOT_USED_3
    NOT_USED_4
    BILATERALLY_DEFINED
    EXTERNALLY_DEFINED
End Enum
End Namespace
