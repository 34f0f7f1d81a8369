' Window message numbers, plus NM_CUSTOMDRAW, a notification code carried inside WM_NOTIFY.
Namespace com.renritor.util.ce
Public Enum WMMessage
	WM_lButtonUp = &H202
	WM_rButtonUp = &H205
	NM_CUSTOMDRAW = -12
	WM_NOTIFY = &H4E
	WM_NOTIFYFORMAT = &H55
	WM_DRAWITEM = &H2B
	WM_COMMAND = &H111
End Enum
End Namespace
