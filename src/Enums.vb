''' <summary>
''' Operation request flags, queued by the buttons and taken one per worker run by DoWork.
''' </summary>
<Flags>
Public Enum Oprt
    Init_bt = 1
    Start_bt = 2
    AllRe_bt = 4
    Chec_bt = 8
    SelRe_bt = 16
End Enum

''' <summary>
''' Mode flags of a sequence: CRC check instead of SUM, the IWC one-button run, formatted select read.
''' </summary>
<Flags>
Public Enum Md
    fCRC = 1
    fIWC = 2
    fFmt = 4
End Enum

''' <summary>
''' Memory type, as nvm_type and file_type hold it.
''' </summary>
Public Enum MT
    EEPROM = 1
    FLASH = 2
    NVM = 3
End Enum

''' <summary>
''' MakeTx command numbers, named by the code byte they send (and the sub-code after K).
''' </summary>
Public Enum RMC
    C = 0
    F = 2
    G = 3
    K00 = 6
    K04 = 10
    K05 = 11
    K11 = 21
End Enum

''' <summary>
''' MakeTx command numbers of the support window's single reads and writes per memory.
''' </summary>
Public Enum Cmmd
    WeEp = 1
    ReEp = 4
    WeFl = 7
    ReFl = 8
    WeCa = 12
    ReCa = 13
End Enum

''' <summary>
''' Index into file_read.mold_type: UINT8, INT8, UINT16, INT16, UINT32, INT32, FLOAT32.
''' </summary>
Public Enum Enmold
    D00 = 0
    D01 = 1
    D02 = 2
    D03 = 3
    D04 = 4
    D05 = 5
    D06 = 6
End Enum
