''' <summary>
''' Gathers the constants, session globals and small helpers shared across the application. The
''' constants are grouped integer and string codes: application indices, device defaults,
''' organisation types, input and output settings, event codes, door and reader settings, and the
''' short text command codes used in protocol messages. The public g-prefixed fields and
''' bConnectedDB hold login, database, display and integration settings that other code assigns and
''' reads through this module. GetHostName and GetIpV4 query DNS for the local machine, and
''' GetMacAddressNetworkConnected queries WMI network adapters. EncryptString and DecryptString both
''' set up the shared Crypto object with the same private key and algorithm and clear it after each
''' call, so text encrypted by one can be read back by the other.
''' </summary>
Public Module Common

#Region "Application Index"
    ''' <summary>
    ''' Application indices are distinct consecutive integers from 0 to 10, so each value names
    ''' exactly one application.
    ''' </summary>
    Public Const APP_WIZARD As Integer = 0
    Public Const APP_SETUP As Integer = 1
    Public Const APP_CARD_HOLDER As Integer = 2
    Public Const APP_VIEW As Integer = 3
    Public Const APP_DEVICE_VIEW As Integer = 4
    Public Const APP_REPORT As Integer = 5
    Public Const APP_ADMIN As Integer = 6
    Public Const APP_COMM As Integer = 7
    Public Const APP_GRAPHIC_MAP As Integer = 8
    Public Const APP_TIME_ATTENDANCE As Integer = 9
    Public Const APP_MEAL_REPORT As Integer = 10
#End Region

#Region "Device default value"
    ''' <summary>
    ''' Every device default is a String, including the ports and the password, so callers that need
    ''' a number must convert it first.
    ''' </summary>
    Public Const DEVICE_TYPE_DFT As String = "D4X"
    Public Const IP_ADDRESS_DFT As String = "192.168.100.101"
    Public Const SUBNET_DFT As String = "255.255.255.0"
    Public Const GATEWAY_DFT As String = "255.255.255.0"
    Public Const NETWORK_PORT_DFT As String = "2005"
    Public Const WEB_PORT_DFT As String = "80"
    Public Const DEVICE_PASSWORD_DFT As String = "12345678"
#End Region

#Region "Type Definition"
    ''' <summary>
    ''' These type codes run from 0 to 4 and overlap other groups in this module (TYPE_DEPARTMENT
    ''' and ENABLE are both 1), so a value only has meaning together with the field it was read
    ''' from.
    ''' </summary>
    Public Const TYPE_COMPANY As Integer = 0
    Public Const TYPE_DEPARTMENT As Integer = 1
    Public Const TYPE_TITLE As Integer = 2
    Public Const TYPE_AREA As Integer = 3
    Public Const TYPE_FLOOR As Integer = 4
#End Region

#Region "Enable/Disable Definition"
    Public Const DISABLE As Integer = 0
    Public Const ENABLE As Integer = 1
#End Region

#Region "Input Definitions"
    ''' <summary>
    ''' The four-status and two-status input functions share a single numbering, 0 to 2 and 3 to 7,
    ''' so a function code alone shows which kind of input it belongs to.
    ''' </summary>
    Public Const INPUT4_NORMAL As Integer = 0
    Public Const INPUT4_DOOR_CONTACT As Integer = 1
    Public Const INPUT4_EXIT As Integer = 2
    Public Const INPUT2_AC_FAILED As Integer = 3
    Public Const INPUT2_LOW_BATTERY As Integer = 4
    Public Const INPUT2_TAMPER As Integer = 5
    Public Const INPUT2_FIRE As Integer = 6
    Public Const INPUT2_ALARM As Integer = 7

    Public Const INPUT_TYPE_NO As Integer = 0 'Normal Open
    Public Const INPUT_TYPE_NC As Integer = 1 'Normal Closed

    ''' <summary>
    ''' Local input kinds are 0 and 1, and their expansion counterparts are 10 and 20, so local and
    ''' expansion values never collide.
    ''' </summary>
    Public Const INPUT4 As Integer = 0
    Public Const INPUT2 As Integer = 1
    Public Const INPUT4_EXP As Integer = 10
    Public Const INPUT2_EXP As Integer = 20

    ''' <summary>
    ''' The status-enable selectors repeat the values of INPUT4 and INPUT2, 0 and 1.
    ''' </summary>
    Public Const INPUT4STATUSENABLE As Integer = 0
    Public Const INPUT2STATUSENABLE As Integer = 1
#End Region

#Region "Output Definitions"
    ''' <summary>
    ''' Output function and output mode are separate numberings that both start at 0, so OUTPUT_LOCK
    ''' and OUTPUT_MODE_OPEN are both 1 but mean different settings.
    ''' </summary>
    Public Const OUTPUT_NORMAL As Integer = 0
    Public Const OUTPUT_LOCK As Integer = 1
    Public Const OUTPUT_ALARM As Integer = 2
    Public Const OUTPUT_MODE_NORMAL As Integer = 0
    Public Const OUTPUT_MODE_OPEN As Integer = 1
    Public Const OUTPUT_MODE_CLOSURE As Integer = 2

    ''' <summary>
    ''' OUTPUT_DEFAULT_TIME shares the value 3 with OUTPUT_OP_STAY, so a 3 is read as a time or as
    ''' an operation depending on which field holds it.
    ''' </summary>
    Public Const OUTPUT_OP_OFF As Integer = 0
    Public Const OUTPUT_OP_ON As Integer = 1
    Public Const OUTPUT_OP_CLOCK As Integer = 2
    Public Const OUTPUT_OP_STAY As Integer = 3
    Public Const OUTPUT_DEFAULT_TIME As Integer = 3
    ''' <summary>
    ''' 65535 is the largest value a 16-bit unsigned field can hold.
    ''' </summary>
    Public Const OUTPUT_OP_INFINITY_TIME As Integer = 65535

    ''' <summary>
    ''' Unlike the integer operation codes above, this one is a String, so it cannot be compared
    ''' directly with them.
    ''' </summary>
    Public Const OUTPUT_OP_FIRE_RELEASE As String = "FIRE_RELEASE"

    ''' <summary>
    ''' Input modes are ordered differently from output modes: here NORMAL is 2, while
    ''' OUTPUT_MODE_NORMAL is 0, so the two sets must not be swapped.
    ''' </summary>
    Public Const INPUT_MODE_CLOSURE As Integer = 0
    Public Const INPUT_MODE_ALLOW As Integer = 1
    Public Const INPUT_MODE_NORMAL As Integer = 2

    Public Const ARMDISARM_OP_ARM As Integer = 0
    Public Const ARMDISARM_OP_DISARM As Integer = 1

#End Region

#Region "Event Definitions"
    ''' <summary>
    ''' The event codes in the regions below restart at 0 in each group, for example 0 is both
    ''' EVENT_READER_NORMAL_ACCESS_GRNT and EVENT_SYSTEM_LOCAL_FIRE_SIGNAL, so an event code is told
    ''' apart only together with its event type.
    ''' </summary>
    Public Const EVENT_TYPE_READER As Integer = 0
    Public Const EVENT_TYPE_4_STATUS_INPUT As Integer = 1
    Public Const EVENT_TYPE_2_STATUS_INPUT As Integer = 2
    Public Const EVENT_TYPE_SYSTEM As Integer = 3
    Public Const EVENT_TYPE_GROUP_OUTPUT As Integer = 4

#Region "Local Output"
    ''' <summary>
    ''' Local outputs are numbered from 1, not 0, and range from 1 to 8.
    ''' </summary>
    Public Const LOCAL_OUTPUT_1 As Integer = 1
    Public Const LOCAL_OUTPUT_2 As Integer = 2
    Public Const LOCAL_OUTPUT_3 As Integer = 3
    Public Const LOCAL_OUTPUT_4 As Integer = 4
    Public Const LOCAL_OUTPUT_5 As Integer = 5
    Public Const LOCAL_OUTPUT_6 As Integer = 6
    Public Const LOCAL_OUTPUT_7 As Integer = 7
    Public Const LOCAL_OUTPUT_8 As Integer = 8
#End Region

#Region "Global Output"
    ''' <summary>
    ''' Global outputs run from 1 to 10 and reuse the numbers 1 to 8 of the local outputs, so the
    ''' region of an output number must be known.
    ''' </summary>
    Public Const GLOBAL_OUTPUT_1 As Integer = 1
    Public Const GLOBAL_OUTPUT_2 As Integer = 2
    Public Const GLOBAL_OUTPUT_3 As Integer = 3
    Public Const GLOBAL_OUTPUT_4 As Integer = 4
    Public Const GLOBAL_OUTPUT_5 As Integer = 5
    Public Const GLOBAL_OUTPUT_6 As Integer = 6
    Public Const GLOBAL_OUTPUT_7 As Integer = 7
    Public Const GLOBAL_OUTPUT_8 As Integer = 8
    Public Const GLOBAL_OUTPUT_9 As Integer = 9
    Public Const GLOBAL_OUTPUT_10 As Integer = 10
#End Region

#Region "Reader"
    ''' <summary>
    ''' Reader event codes are contiguous from 0 to 37; the _GRNT names occupy 0 through 6, and the
    ''' codes from 7 up name refused or failed attempts.
    ''' </summary>
    Public Const EVENT_READER_NORMAL_ACCESS_GRNT As Integer = 0
    Public Const EVENT_READER_VISITOR_ACCESS_GRNT As Integer = 1
    Public Const EVENT_READER_ARM_GRNT As Integer = 2
    Public Const EVENT_READER_DISARM_GRNT As Integer = 3
    Public Const EVENT_READER_MASTER_GRNT As Integer = 4
    Public Const EVENT_READER_LOST_CARD_GRNT As Integer = 5
    Public Const EVENT_READER_GUIDE_CARD_GRNT As Integer = 6
    Public Const EVENT_READER_OVERTIME_RETRY_COUNT As Integer = 7
    Public Const EVENT_READER_VISITOR_LEVEL_ERR As Integer = 8
    Public Const EVENT_READER_GUIDE_LEVEL_ERR As Integer = 9
    Public Const EVENT_READER_ARM_CARD_LEVEL_ERR As Integer = 10
    Public Const EVENT_READER_ARM_USER_CARD_LEVEL_ERR As Integer = 11
    Public Const EVENT_READER_ARM_USER_CARD_LEVEL_ETC_ERR As Integer = 12
    Public Const EVENT_READER_DISARM_CARD_LEVEL_ERR As Integer = 13
    Public Const EVENT_READER_DISARM_USER_CARD_LEVEL_ERR As Integer = 14
    Public Const EVENT_READER_DISARM_USER_CARD_LEVEL_ETC_ERR As Integer = 15
    Public Const EVENT_READER_MASTER_CARD_LEVEL_ERR As Integer = 16
    Public Const EVENT_READER_MASTER_USER_CARD_LEVEL_ERR As Integer = 17
    Public Const EVENT_READER_MASTER_USER_CARD_LEVEL_ETC_ERR As Integer = 18
    Public Const EVENT_READER_OVERTIME_USER_CARD_INPUT As Integer = 19
    Public Const EVENT_READER_TRY_ACCESS_IN_READER_LOCKING As Integer = 20
    Public Const EVENT_READER_TRY_ACCESS_IN_READER_ARMED As Integer = 21
    Public Const EVENT_READER_TRY_ACCESS_IN_READER_ACCESS_BLOCK_TIMESCHEDULE As Integer = 22
    Public Const EVENT_READER_TRY_ACCESS_IN_READER_TEMP_BLOCK As Integer = 23
    Public Const EVENT_READER_OVERTIME_PASSWORD_INPUT As Integer = 24
    Public Const EVENT_READER_TRY_ACCESS_UNREGISTED_CARD As Integer = 25
    Public Const EVENT_READER_PASSWORD_FAILED As Integer = 26
    Public Const EVENT_READER_TRY_ACCESS_OF_RESTRICTED_CARD As Integer = 27
    Public Const EVENT_READER_TRY_ACCESS_TO_UNAPPROVED_READER As Integer = 28
    Public Const EVENT_READER_ACCESS_LEVEL_ERR As Integer = 29
    Public Const EVENT_READER_CARD_TIMESCHEDULE_ERR As Integer = 30
    Public Const EVENT_READER_OUT_OF_PERIOD As Integer = 31
    Public Const EVENT_READER_ANTIPASSBACK_ERR_HARD As Integer = 32
    Public Const EVENT_READER_ANTIPASSBACK_ERR_SOFT As Integer = 33
    Public Const EVENT_READER_ANTIPASSBACK_ERR_TIMED As Integer = 34
    Public Const EVENT_READER_SHORTAGE_OF_COUNT_VALUE As Integer = 35
    Public Const EVENT_READER_SUPERVISOR_SIGNAL_ERR As Integer = 36
    Public Const EVENT_READER_ETC_ERR As Integer = 37
#End Region

#Region "Input"
    ''' <summary>
    ''' Four-status inputs add cut, short, door-open and forced-open states (2 to 5) beyond off and
    ''' on, while two-status inputs have only off and on, with the same values 0 and 1.
    ''' </summary>
    Public Const EVENT_INPUT_4_STATUS_OFF As Integer = 0
    Public Const EVENT_INPUT_4_STATUS_ON As Integer = 1
    Public Const EVENT_INPUT_4_STATUS_CUT As Integer = 2
    Public Const EVENT_INPUT_4_STATUS_SHORT As Integer = 3
    Public Const EVENT_INPUT_4_STATUS_DOOR_OPEN As Integer = 4
    Public Const EVENT_INPUT_4_STATUS_FORCED_DOOR_OPEN As Integer = 5

    Public Const EVENT_INPUT_2_STATUS_OFF As Integer = 0
    Public Const EVENT_INPUT_2_STATUS_ON As Integer = 1
#End Region

#Region "System"
    ''' <summary>
    ''' System event codes run from 0 to 6, with connect and disconnect codes paired for the network
    ''' (3, 4) and the host (5, 6).
    ''' </summary>
    Public Const EVENT_SYSTEM_LOCAL_FIRE_SIGNAL As Integer = 0
    Public Const EVENT_SYSTEM_GLOBAL_FIRE_SIGNAL As Integer = 1
    Public Const EVENT_SYSTEM_SYSTEM_BOOT As Integer = 2
    Public Const EVENT_SYSTEM_CONNECT_WITH_NETWORK As Integer = 3
    Public Const EVENT_SYSTEM_DISCONNECT_WITH_NETWORK As Integer = 4
    Public Const EVENT_SYSTEM_CONNECT_WITH_HOST As Integer = 5
    Public Const EVENT_SYSTEM_DISCONNECT_WITH_HOST As Integer = 6
#End Region

#End Region

#Region "Default value"
    ''' <summary>
    ''' These defaults are strings, so they are stored and compared as text, not as numbers.
    ''' </summary>
    Public Const AREA_DEFAULT As String = "AREA"
    Public Const AREAFLOOR_DEFAULT As String = "1F"
    Public Const TIMESCHEDULE_NA As String = "0"

#Region "Door Control type"
    ''' <summary>
    ''' Each device family restarts its door control type at "0", and as the value rises the door
    ''' count in the name falls (for D8X, "0" is 8 doors and "4" is 4), so a value is read only
    ''' alongside the device type.
    ''' </summary>
    Public Const D2X_DOOR_2_CONTROL_TYPE As String = "0"
    Public Const D2X_DOOR_1_CONTROL_TYPE As String = "1"

    Public Const D4X_DOOR_4_CONTROL_TYPE As String = "0"
    Public Const D4X_DOOR_2_CONTROL_TYPE As String = "1"
    Public Const D4X_DOOR_3_CONTROL_TYPE As String = "2"

    Public Const D8X_DOOR_8_CONTROL_TYPE As String = "0"
    Public Const D8X_DOOR_7_CONTROL_TYPE As String = "1"
    Public Const D8X_DOOR_6_CONTROL_TYPE As String = "2"
    Public Const D8X_DOOR_5_CONTROL_TYPE As String = "3"
    Public Const D8X_DOOR_4_CONTROL_TYPE As String = "4"

    Public Const D2S_DOOR_2_CONTROL_TYPE As String = "0"
    Public Const D2S_DOOR_1_CONTROL_TYPE As String = "1"

    ''' <summary>
    ''' Door direction is stored as the text "0" for entry and "1" for exit.
    ''' </summary>
    Public Const DOOR_ENTRY As String = "0"
    Public Const DOOR_EXIT As String = "1"

#End Region

    ''' <summary>
    ''' The general default level is "0", while card holders get "3".
    ''' </summary>
    Public Const LEVEL_DEFAULT As String = "0"
    Public Const LEVEL_DEFAULT_CARDHOLDER As String = "3"

    Public Const RF_ONLY As String = "0"
    Public Const RF_PASSWORD As String = "1"

    ''' <summary>
    ''' ACCESSRIGHT_ALL is the three-character text "000", so a string comparison against "0" or
    ''' "0000" does not match it; ACCESSRIGHT_DISABLE below is four characters.
    ''' </summary>
    Public Const ACCESSRIGHT_ALL As String = "000"
    ''' <summary>
    ''' This default is the same text as READER_TYPE_0, so both describe the same auto choice.
    ''' </summary>
    Public Const WIEGAND_TYPE_DEFAULT As String = "0: Auto"

    Public Const APB_PERMIT As String = "P"
    Public Const APB_DENY As String = "D"

    Public Const ACCESSRIGHT_DISABLE As String = "9999"
    ''' <summary>
    ''' Each reader type label begins with its numeric code, followed by a colon and a description,
    ''' for example "21: 32bit (Parity)" carries the code 21; codes are grouped in tens by bit
    ''' length, from 10 for 26 bits to 110 for 35 bits.
    ''' </summary>
    Public Const READER_TYPE_0 As String = "0: Auto"
    Public Const READER_TYPE_10 As String = "10: Standard 26bit (H10301)"
    Public Const READER_TYPE_11 As String = "11: Ext 26bit"
    Public Const READER_TYPE_12 As String = "12: Nibble Bit Reverse Standard 26bit"
    Public Const READER_TYPE_20 As String = "20: 32bit (No Parity)"
    Public Const READER_TYPE_21 As String = "21: 32bit (Parity)"
    Public Const READER_TYPE_22 As String = "22: 32bit (No Parity 32bit CN)"
    Public Const READER_TYPE_23 As String = "23: 32bit (Reverse 32bit CN)"
    Public Const READER_TYPE_30 As String = "30: Standard 34bit"
    Public Const READER_TYPE_31 As String = "31: Ext 34bit"
    Public Const READER_TYPE_32 As String = "32: Ext Reverse 34bit"
    Public Const READER_TYPE_33 As String = "33: Standard Reverse 34bit"
    Public Const READER_TYPE_40 As String = "40: Standard 37bit (H10302)"
    Public Const READER_TYPE_41 As String = "41: Standard 37bit (H10304)"
    Public Const READER_TYPE_42 As String = "42: HID Customer MAXXESS 37bit M901313A Type"
    Public Const READER_TYPE_50 As String = "50: Pyramid 39bit"
    Public Const READER_TYPE_60 As String = "60: ACTAtec 40bit"
    Public Const READER_TYPE_70 As String = "70: 42bit (Parity)"
    Public Const READER_TYPE_80 As String = "80: 56bit (No Parity)"
    Public Const READER_TYPE_90 As String = "90: 64bit (HID OFFICIAL)"
    Public Const READER_TYPE_91 As String = "91: 64bit (ISO15693 CARD_NP-64CN)"
    Public Const READER_TYPE_92 As String = "92: 64bit (ISO15693 CARD_NP-32FC+32CN)"
    Public Const READER_TYPE_93 As String = "93: 64bit (ISO15693 CARD_NP-32CN)"
    Public Const READER_TYPE_94 As String = "94: 64bit (90 or 93 CARD INPUT)"
    Public Const READER_TYPE_100 As String = "100: 66bit (ISO15693 CARD)"
    Public Const READER_TYPE_110 As String = "110: 35bit (No Parity)"
    Public Const READER_TYPE_111 As String = "111: 35bit (C1K-HID)"

#Region "COMM CODE"
    ''' <summary>
    ''' Every command code from here to the expansion board code is four characters; the biometric
    ''' ID codes further down are five to seven characters, so any handling that assumes a fixed
    ''' width must allow for them. Registration and removal codes differ in the third letter, R
    ''' versus D.
    ''' </summary>
    Public Const PROTOCOL_ID_REG0 As String = "IDR0"
    Public Const PROTOCOL_ID_REG1 As String = "IDR1"
    Public Const PROTOCOL_ID_UNREG As String = "IDD0"
    Public Const PROTOCOL_ID_REG1_BATCH As String = "IDRB"
    Public Const PROTOCOL_ID_UNREG_BATCH As String = "IDDB"
    Public Const PROTOCOL_ACCESSGROUP_REG As String = "IAG0"

    ''' <summary>
    ''' The reader command codes RDD0 to RDD5 differ only in the last digit, so each digit picks one
    ''' reader setting.
    ''' </summary>
    Public Const PROTOCOL_READER_TYPE As String = "RDD0"
    Public Const PROTOCOL_READER_INFO As String = "RDD1"
    Public Const PROTOCOL_READER_ALARM As String = "RDD2"
    Public Const PROTOCOL_READER_ARMDISARM_SET As String = "RDD3"
    Public Const PROTOCOL_READER_ARMDISARM_CTRL As String = "RDD4"
    Public Const PROTOCOL_READER_ARMDISARM_INPUT_OUTPUT_OP_SET As String = "RDD5"

    ''' <summary>
    ''' Controller codes CTR0 to CTR6 follow the same pattern, one digit per controller operation.
    ''' </summary>
    Public Const PROTOCOL_CONTROLLER_EVENT_OVERWRT As String = "CTR0"
    Public Const PROTOCOL_CONTROLLER_GLOBAL_SET As String = "CTR1"
    Public Const PROTOCOL_CONTROLLER_SPACE_SET As String = "CTR2"
    Public Const PROTOCOL_CONTROLLER_ANTIPASSBACK As String = "CTR3"
    Public Const PROTOCOL_DATE_TIME_SET As String = "CTR4"
    Public Const PROTOCOL_INITIALIZATION As String = "CTR5"
    Public Const PROTOCOL_FIRE_RELEASE As String = "CTR6"

    Public Const PROTOCOL_RD_IN_OUT_SYS_EVENT_OUTPUT_TIME As String = "IOD0"
    Public Const PROTOCOL_INPUT_DEVICE_SET As String = "ITO0"
    Public Const PROTOCOL_INPUT_DEVICE_INFORMATION_SET As String = "IIO0"
    Public Const PROTOCOL_OUTPUT_TIMESCHEDULE_SET As String = "OPT0"
    Public Const PROTOCOL_TIMESCHEDULE_REG As String = "TSD0"
    Public Const PROTOCOL_HOLIDAY_REG As String = "HOL0"

    ''' <summary>
    ''' The trailing digit picks the variant: 0 and 1 for output mode and output control, and local
    ''' versus expansion for the input mode codes.
    ''' </summary>
    Public Const PROTOCOL_OUTPUT_MODE0 As String = "OPM0"
    Public Const PROTOCOL_OUTPUT_MODE1 As String = "OPM1"

    Public Const PROTOCOL_INPUT_MODE_LOCAL As String = "IPM0"
    Public Const PROTOCOL_INPUT_MODE_EXP As String = "IPM1"

    Public Const PROTOCOL_OUTPUT_CONTROL0 As String = "OPC0"
    Public Const PROTOCOL_OUTPUT_CONTROL1 As String = "OPC1"

    Public Const PROTOCOL_FLASH_WRITE As String = "FLW0"
    Public Const PROTOCOL_SCHEDULED_OUTPUT_OPERATION As String = "AOS0"
    Public Const PROTOCOL_EXPANSION_BOARD_SET As String = "EBI0"


    '-----------------------------------------------
    ' Biostation A (Fingerprint authentication)
    '----------------------------------------------
    Public Const PROTOCOL_ID_REG_BIOSTATION As String = "IDRBS"
    ''' <summary>
    ''' As with IDR and IDD above, each unregister code here is its register code with R changed to
    ''' D.
    ''' </summary>
    Public Const PROTOCOL_ID_UNREG_BIOSTATION As String = "IDDBS"

    '*********************************************************
    '* [R3] Additional Biostation A Protocols is changed.
    '*********************************************************
    Public Const PROTOCOL_ID_REG_BIOSTATION2 As String = "IDRBS2"
    Public Const PROTOCOL_ID_UNREG_BIOSTATION2 As String = "IDDBS2"

    '*********************************************************
    '* [R3] New Biostation A Protocols is added.
    '*********************************************************
    Public Const PROTOCOL_ID_REG_TSG As String = "IDRTSG"
    Public Const PROTOCOL_ID_UNREG_TSG As String = "IDDTSG"

    '-----------------------------------------------
    ' Iris authentication
    '----------------------------------------------
    Public Const PROTOCOL_ID_REG_IRISID As String = "IDRIRID"
    Public Const PROTOCOL_ID_UNREG_IRISID As String = "IDDIRID"

#End Region

    ''' <summary>
    ''' This two-character code stands apart from the command codes, which are all four characters
    ''' or longer.
    ''' </summary>
    Public Const COM_CODE_SENDING_WAITING As String = "SW"

    '-----------------------------------------------
    ' Reader function
    '----------------------------------------------
    Public Const READER_FUNC_ACCESS_CONTROL As String = "A"
    ''' <summary>
    ''' Reader functions are single-letter codes: "A" for access control, "M" for meal management
    ''' and "F" for fingerprint.
    ''' </summary>
    Public Const READER_FUNC_MEAL_MANAGEMENT As String = "M"
    Public Const READER_FUNC_FINGERPRINT As String = "F"

#Region "Default Connection Parameters"
    ''' <summary>
    ''' These public fields are shared by all code that uses the module; as String fields they are
    ''' Nothing until something assigns them.
    ''' </summary>
    Public gLoginID As String
    Public gLoginName As String
    Public gLoginPassword As String
    Public gDatabaseServer As String
    Public gDatabaseName As String
    Public gDatabaseLoginID As String
    Public gDatabaseLoginPassword As String
    Public gLocalIP As String
    Public gLanguage As String
    ''' <summary>
    ''' bConnectedDB is False until code elsewhere sets it.
    ''' </summary>
    Public bConnectedDB As Boolean

    Public gSkinName As String

    Public gEvsCardEvent As String

    Public gEvsCardAlarm As String

    Public gEvsExitButtonOff As String
    Public gEvsExitButtonOn As String
    Public gEvsDoorContactOff As String
    Public gEvsDoorContractOn As String
    Public gEvsSensorInputOff As String
    Public gEvsSensorInputOn As String
    Public gEvsOtherInputOff As String
    Public gEvsOtherInputOn As String

    ''' <summary>
    ''' The integration enable flag is a String, not a Boolean, so its state is checked by comparing
    ''' text.
    ''' </summary>
    Public gSIIntegEnable As String
    Public gSIIntegServerName As String
    Public gSIIntegDatabaseName As String
    Public gSIIntegServerID As String
    Public gSIIntegServerPassword As String


    Public gAppOptHexaCardFormat As String

#End Region

#End Region

    ''' <summary>
    ''' The key and algorithm are private and shared by EncryptString and DecryptString; if either
    ''' changes, text encrypted earlier no longer decrypts and DecryptString returns "".
    ''' </summary>
    Private mEnc_key As String = "ENCRYPTION_KEY_PLACEHOLDER"
    Private mEnc_alg As Crypto.Algorithm = Crypto.Algorithm.TripleDES

    ''' <summary>
    ''' Returns the local machine's DNS host name, as reported by System.Net.Dns.
    ''' </summary>
    Public Function GetHostName() As String
        Dim strHostName As String
        strHostName = System.Net.Dns.GetHostName()
        Return strHostName
    End Function

    ''' <summary>
    ''' Resolves the local host name and returns the first IPv4 address in the order DNS lists them,
    ''' or "" when there is none; DNS exceptions are not caught and reach the caller.
    ''' </summary>
    Public Function GetIpV4() As String
        Dim strHostName As String
        Dim strIpAddress As String
        Dim ipEntry As System.Net.IPHostEntry
        Dim addr As System.Net.IPAddress

        strHostName = System.Net.Dns.GetHostName()
        ipEntry = System.Net.Dns.GetHostEntry(strHostName)
        strIpAddress = ""
        For Each addr In ipEntry.AddressList
            ' Brower each ip address
            If addr.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then
                strIpAddress = addr.ToString
                Exit For
            End If
        Next

        Return strIpAddress
    End Function

    ''' <summary>
    ''' Returns the MAC address of the first WMI network adapter whose NetConnectionStatus equals 2,
    ''' but only when SystemInformation.Network reports a network is present; otherwise it returns
    ''' "".
    ''' </summary>
    Public Function GetMacAddressNetworkConnected() As String
        Dim objQuery As Management.ManagementObjectSearcher
        Dim objMgmtVisit As Management.ManagementObject
        Dim bResult As Boolean = SystemInformation.Network
        If (bResult) Then

            ' Show macaddress if only Network is online'
            bResult = False
            objQuery = New Management.ManagementObjectSearcher("SELECT NetConnectionStatus, MacAddress FROM Win32_NetworkAdapter")

            For Each objMgmtVisit In objQuery.Get
                If Not IsDBNull(objMgmtVisit("NetConnectionStatus")) Then
                    ' Convert.ToInt32 turns the WMI status into an integer so it can be compared
                    ' with 2.
                    If Convert.ToInt32(objMgmtVisit("NetConnectionStatus")).Equals(2) Then
                        ' The function returns on the first match, so when several adapters
                        ' qualify, only the first one WMI enumerates is reported.
                        Return CType(objMgmtVisit("Macaddress"), String)
                    End If
                End If
            Next

        End If
        ' Reached both when no network is present and when no adapter matches, so an empty result
        ' does not say which of the two happened.
        Return ""
    End Function

    ''' <summary>
    ''' Sets the algorithm, Base64 encoding and key on the shared Crypto object before encrypting,
    ''' so output is Base64 text that DecryptString accepts; if encryption reports failure, "" is
    ''' returned.
    ''' </summary>
    Public Function EncryptString(ByVal paString As String) As String
        Crypto.EncryptionAlgorithm = mEnc_alg
        Dim encstr As String = ""
        Crypto.Encoding = Crypto.EncodingType.BASE_64
        Crypto.Key = mEnc_key
        If (Crypto.EncryptString(paString)) Then
            encstr = Crypto.Content
        End If
        ' Clear runs only after Content has been copied, so the result is kept while no key or
        ' content is left in Crypto for the next caller.
        Crypto.Clear()

        Return encstr
    End Function

    ''' <summary>
    ''' Mirrors EncryptString with the same algorithm, encoding and key; the input should be Base64
    ''' text from EncryptString. A failed decryption gives "", which cannot be told apart from
    ''' decrypting an empty string.
    ''' </summary>
    Public Function DecryptString(ByVal paEncString As String) As String
        Crypto.EncryptionAlgorithm = mEnc_alg
        Dim decstr As String = ""
        Crypto.Encoding = Crypto.EncodingType.BASE_64
        Crypto.Key = mEnc_key
        ' DecryptString takes no argument, so the cipher text is placed in Content first; on
        ' success Content then holds the plain text.
        Crypto.Content = paEncString
        If (Crypto.DecryptString()) Then
            decstr = Crypto.Content
        Else
            decstr = ""
        End If
        ' As in EncryptString, Crypto is cleared after the result is copied, whether or not
        ' decryption succeeded.
        Crypto.Clear()

        Return decstr
    End Function
End Module
