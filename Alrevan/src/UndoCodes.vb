''' <summary>The same undo record codes as TypeOfAction, as the erase and move routines name them.</summary>
Public Enum UndoCodes As Short
    changepoint = 0
    eraseone = 1
    addone = 2
    undobegining = 3
    undoend = 4
End Enum
