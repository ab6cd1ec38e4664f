''' <summary>
''' DALI address types and command bytes that the wizard sends through DaliSend, from the DALI
''' standard (IEC 62386). An address type goes in DaliSend's first argument. Special commands go
''' with DALI_CMD as the address (their data byte follows); the other commands are sent to a
''' device, group or broadcast address.
''' </summary>
Public Module DaliCommands
    ' Address types, as DaliSocket numbers them (broadcast 0, group 1, short address 2).
    Public Const DALI_INDIRECT_ARC As Byte = 2     ' a command to one short address
    Public Const DALI_CMD As Byte = 3              ' a special command

    ' Commands to a device
    Public Const CMD_RECALL_MAX_LEVEL As Byte = 5
    Public Const CMD_RESET As Byte = 32
    Public Const CMD_SET_MAX_ARC_LEVEL As Byte = 42  ' store the DTR as maximum level
    Public Const CMD_SET_MIN_ARC_LEVEL As Byte = 43  ' store the DTR as minimum level

    ' Special commands
    Public Const CMD_TERMINATE As Byte = &HA1
    Public Const CMD_SET_SEARCH_ADDR_H As Byte = &HB1
    Public Const CMD_SET_SEARCH_ADDR_M As Byte = &HB3
    Public Const CMD_SET_SEARCH_ADDR_L As Byte = &HB5
    Public Const CMD_SET_SHORT_ADDRESS As Byte = &HB7    ' program short address
    Public Const CMD_VERIFY_SHORT_ADDRESS As Byte = &HB9
    Public Const CMD_QUERY_SHORT_ADDRESS As Byte = &HBB
    Public Const CMD_ENABLE_DEVICE_TYPE_X As Byte = &HC1
End Module

''' <summary>
''' The levels of the wiring test's cycle and the special commands that start Find New.
''' </summary>
Public Class [Enum]
    Public Enum DeviceType As Byte
        DT_MAX = 5     ' RECALL MAX LEVEL
        DT_MIN = 6     ' RECALL MIN LEVEL
    End Enum

    Public Enum COMMAND2 As Byte
        CMD_INITIALISE = &HA5
        CMD_RANDOMISE = &HA7
    End Enum
End Class
