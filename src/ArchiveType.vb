''' <summary>
''' What a comic was opened from: an archive, a PDF or a folder of images.
''' </summary>
Public Enum ArchiveType
    Unknown
    CBZ
    CBR
    PDF
    OpenDirectory
End Enum
