' Tree view message codes offset from TV_FIRST; for example, TVM_HITTEST is &H1100 + 17 = &H1111.
Namespace com.renritor.util.ce
Public Enum TVMessage
	TV_FIRST = &H1100
	TVM_GETITEMRECT = (TV_FIRST + 4)
	TVM_HITTEST = (TV_FIRST + 17)
	TVM_SELECTITEM = (TV_FIRST + 11)
End Enum
End Namespace
