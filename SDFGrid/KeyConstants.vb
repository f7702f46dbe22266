''' <summary>Key codes the panels compare with KeyDownEventArgs.KeyCode and KeyPressEventArgs.KeyAscii.</summary>
Public Enum KeyDownConstants As Short
    vbKeyBack = 8
    vbKeyDelete = 46
End Enum

Public Enum KeyPressConstants As Short
    vbKeyReturn = 13
End Enum
