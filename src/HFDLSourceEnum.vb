''' <summary>
''' Lists the HFDL data sources as integer codes, with -1 meaning none.
''' </summary>
Public Enum HFDLSourceEnum
    HFDLSOURCENOTHING = -1
    HFDLSOURCEDUMPHFDL = 0
    HFDLSOURCEPCHFDL = 1
    HFDLSOURCEMULTIPSK = 2
End Enum
