Namespace com.renritor.util.ce
	''' <summary>
	''' Implementers get the raw button code, one of KeysHardware's 193 to 197.
	''' </summary>
	Public Interface HardBtnHandle
		''' <summary>
		''' Reacts when the user presses an hardware key
		''' </summary>
		''' <param name="button">This parameter has value as one of Bttons handle constant: Button1 =0xC1(193 in decimal) ...</param>
		Sub hardBtnPressed(ByVal button As Integer)
	End Interface
End Namespace
