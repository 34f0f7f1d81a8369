' Sends presses of five hardware buttons to the program. Register5HotKey takes each button from
' its current owner with UnregisterFunc1, then registers it on the given window handle. Each
' button's KeysHardware value serves as both its hot key id and its key code.
' ButtonMessageWindow's WndProc forwards each WM_HOTKEY to a HardBtnHandle, passing that id as an
' integer.
Imports TalmeZo.OpenNETCF_EX.Win32
Imports Microsoft.WindowsCE.Forms

Namespace com.renritor.util.ce
Public Class HotButton
    Public Shared Sub Register5HotKey(ByVal hWnd As IntPtr)
        ' Each button is released before it is registered, because RegisterHotKey fails for a key
        ' combination that another window already holds.
        CeCoreImport.UnregisterFunc1(KeyModifiers.Windows, KeysHardware.Hardware1)

        CeCoreImport.RegisterHotKey(hWnd, KeysHardware.Hardware1, KeyModifiers.Windows, KeysHardware.Hardware1)

        CeCoreImport.UnregisterFunc1(KeyModifiers.Windows, KeysHardware.Hardware2)
        CeCoreImport.RegisterHotKey(hWnd, KeysHardware.Hardware2, KeyModifiers.Windows, KeysHardware.Hardware2)

        CeCoreImport.UnregisterFunc1(KeyModifiers.Windows, KeysHardware.Hardware3)
        CeCoreImport.RegisterHotKey(hWnd, KeysHardware.Hardware3, KeyModifiers.Windows, KeysHardware.Hardware3)

        CeCoreImport.UnregisterFunc1(KeyModifiers.Windows, KeysHardware.Hardware4)
        CeCoreImport.RegisterHotKey(hWnd, KeysHardware.Hardware4, KeyModifiers.Windows, KeysHardware.Hardware4)


        CeCoreImport.UnregisterFunc1(KeyModifiers.Windows, KeysHardware.Hardware5)
        CeCoreImport.RegisterHotKey(hWnd, KeysHardware.Hardware5, KeyModifiers.Windows, KeysHardware.Hardware5)
    End Sub
End Class

Public Class ButtonMessageWindow
    Inherits MessageWindow

    ' Keep track of the handler
    Private handler As HardBtnHandle

    ''' <summary>
    ''' Standard Windows message number for a hot key press.
    ''' </summary>
    Public Shared WM_HOTKEY As Integer = &H312

    ' This constructor simply copies the caller's
    ' handler reference for our use
    Public Sub New(ByVal handler As HardBtnHandle)
        MyBase.New()

        Me.handler = handler
    End Sub

    ' Override WndProc to handle WM_HOTKEY messages
    ' Simply notify our handler that a
    ' hotkey message was received
    Protected Overrides Sub WndProc(ByRef msg As Microsoft.WindowsCE.Forms.Message)
        Select Case msg.Msg
            Case ButtonMessageWindow.WM_HOTKEY
                ' For WM_HOTKEY, WParam carries the id given to RegisterHotKey, which here is the
                ' button's KeysHardware value.
                handler.hardBtnPressed(msg.WParam.ToInt32())
            Case Else
                ' Every other message goes to the base window procedure.
                MyBase.WndProc(msg)
        End Select
    End Sub
End Class


End Namespace
