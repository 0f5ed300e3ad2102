' Stand-in for SevenZipSharp's enums: archive formats, levels, methods and modes of compression.
Namespace SevenZip

    Public Enum OutArchiveFormat
        SevenZip
        Zip
        GZip
        BZip2
        Tar
        XZ
    End Enum

    Public Enum CompressionLevel
        None
        Fast
        Low
        Normal
        High
        Ultra
    End Enum

    Public Enum CompressionMethod
        Copy
        Deflate
        Deflate64
        BZip2
        Lzma
        Lzma2
        Ppmd
        [Default]
    End Enum

    Public Enum CompressionMode
        Create
        Append
    End Enum

End Namespace
