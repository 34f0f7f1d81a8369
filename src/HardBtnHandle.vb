''' <summary>
''' Callback contract: implementers receive the number of a pressed hardware button.
''' </summary>
Public Interface HardBtnHandle

    Sub hardBtnPressed(ByVal button As Integer)

End Interface
