''' <summary>
''' Integer key codes for five hardware buttons, numbered one to five.
''' </summary>
Public Enum KeysHardware As Integer
    Hardware1 = &HC1
    Hardware2 = &HC2
    Hardware3 = &HC3
    Hardware4 = &HC4
    Hardware5 = &HC5
End Enum
