''' <summary>
''' Undo record codes of the coordinates panel: 0 rewrites a row, 1 inserts one back, 2 removes
''' one; 3 and 4 open and close a group that one undo takes back at once.
''' </summary>
Public Enum TypeOfAction As Short
    Replace = 0
    Delete_ = 1
    Add = 2
    EndAction = 3
    LastAction = 4
End Enum
