''' <summary>
''' Holds one shared full file path, which starts as an empty string.
''' </summary>
Module ModRef
    Public G_IF_REF_FileFullpath As String = ""
End Module
