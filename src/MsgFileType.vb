''' <summary>
''' Kinds of message file, stored as a byte, with Unknown as the default.
''' </summary>
Public Enum MsgFileType As Byte
    Unknown
    Rec
    Hex_A_
    Hex_2508
    Hex_00000000
    Hex_FFFFFF50
    Hex_53444244
    Hex_52444244_A
    Hex_52444244_B
    Hex_52444244_C
    Hex_52444244_D
    SQLite
    SQLite_A
    SQLite_B
    SQLite_C
End Enum
