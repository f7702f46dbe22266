''' <summary>File attribute bits, as UndoFileAttrib clears them from a file.</summary>
Public Enum FILE_ATRRIB As Integer
    FA_READONLY = 1
    FA_HIDDEN = 2
    FA_SYSTEM = 4
    FA_ARCHIVE = 32
End Enum
