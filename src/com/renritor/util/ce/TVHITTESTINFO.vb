' Hit-test types for tree views: CEUtil fills pt, sends TVM_HITTEST, then reads flags and hItem.
Imports System.Drawing

Namespace com.renritor.util.ce
Public Enum TVHT
	TVHT_NOWHERE = &H1
	TVHT_ONITEMICON = &H2
	TVHT_ONITEMLABEL = &H4
	''' <summary>
	''' TVHT_ONITEM combines the icon, label and state-icon bits: &amp;H2 Or &amp;H4 Or &amp;H40
	''' gives &amp;H46.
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

Public Structure TVHITTESTINFO
	Public pt As Point
	Public flags As TVHT
	Public hItem As IntPtr
End Structure


End Namespace
