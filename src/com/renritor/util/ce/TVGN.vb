' Tree view item codes; selectNodeAfterTap sends TVGN_CARET with TVM_SELECTITEM to select a node.
Namespace com.renritor.util.ce
	Public Enum TVGN
		TVGN_ROOT = &H0
		TVGN_NEXT = &H1
		TVGN_PREVIOUS = &H2
		TVGN_PARENT = &H3
		TVGN_CHILD = &H4
		TVGN_FIRSTVISIBLE = &H5
		TVGN_NEXTVISIBLE = &H6
		TVGN_PREVIOUSVISIBLE = &H7
		TVGN_DROPHILITE = &H8
		TVGN_CARET = &H9
	End Enum
End Namespace
