''' <summary>
''' Modifier-key flags; each uses a distinct bit, so values combine with Or.
''' </summary>
Public Enum KeyModifiers As Integer
    [None] = 0
    Alt = 1
    Control = 2
    Shift = 4
    Windows = 8
    Modkeyup = &H1000
End Enum
