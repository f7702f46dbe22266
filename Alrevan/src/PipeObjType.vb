''' <summary>Which grid of the sections form a drawn design line is read into.</summary>
Public Enum PipeObjType
    Manhole = 1
    Pipe = 2
End Enum
