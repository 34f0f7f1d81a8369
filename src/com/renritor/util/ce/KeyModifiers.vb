' Modifier bit flags for CeCoreImport.RegisterHotKey and UnregisterFunc1; combine them with Or.
Namespace com.renritor.util.ce
	Public Enum KeyModifiers
		None = 0
		Alt = &H1
		Control = &H2
		Shift = &H4
		Windows = &H8
		Modkeyup = &H1000
	End Enum
End Namespace
