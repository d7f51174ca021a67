''' <summary>
''' Describes a file by its server path, local path and file type.
''' </summary>
Public Interface ITormevoFile

    Property ServerFilePath As String

    Property LocalFilePath As String

    Property FileType As TormevoFileType

End Interface
