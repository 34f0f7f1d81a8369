' Codes for five hardware buttons, running from 193 (&HC1) to 197 in steps of one.
Namespace com.renritor.util.ce
	Public Enum KeysHardware
		Hardware1 = 193
		Hardware2 = 194
		Hardware3 = 195
		Hardware4 = 196
		Hardware5 = 197
	End Enum
End Namespace
