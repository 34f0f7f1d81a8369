''' <summary>
''' Win32 tree-view message numbers written as offsets from TV_FIRST, together with the hit-test
''' flags and result structure that TVM_HITTEST uses.
''' </summary>
Public Enum TVMessage As Integer
    TV_FIRST = &H1100
    ''' <summary>
    ''' TV_FIRST + 4 evaluates to &amp;H1104.
    ''' </summary>
    TVM_GETITEMRECT = TV_FIRST + 4
    TVM_HITTEST = TV_FIRST + 17
    TVM_SELECTITEM = TV_FIRST + 11
End Enum

Public Enum TVHT As Integer
    TVHT_NOWHERE = &H1
    TVHT_ONITEMICON = &H2
    TVHT_ONITEMLABEL = &H4
    ''' <summary>
    ''' Combines the icon, label and state-icon bits: &amp;H2 Or &amp;H4 Or &amp;H40 = &amp;H46.
    ''' </summary>
    TVHT_ONITEM = TVHT_ONITEMICON Or TVHT_ONITEMLABEL Or TVHT_ONITEMSTATEICON
    TVHT_ONITEMINDENT = &H8
    TVHT_ONITEMBUTTON = &H10
    TVHT_ONITEMRIGHT = &H20
    TVHT_ONITEMSTATEICON = &H40
    TVHT_ABOVE = &H100
    TVHT_BELOW = &H200
    TVHT_TORIGHT = &H400
    TVHT_TOLEFT = &H800
End Enum

' Microsoft PSS ID Number: Q155291
Public Structure TVHITTESTINFO
    Dim pt As Point
    Dim flags As TVHT
    Dim hItem As IntPtr
End Structure
