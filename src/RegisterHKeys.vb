Imports System
Imports Microsoft.WindowsCE.Forms
Imports System.Runtime.InteropServices

Public Class RegisterHKeys

    <DllImport("coredll.dll")> _
    Private Shared Function UnregisterFunc1(ByVal modifiers As KeyModifiers, _
    ByVal keyID As Integer) As Boolean
    End Function

    ' the value of key modifiers, ctrl, windows are different in different platform

    'To Check key press event.
    <DllImport("coredll.dll", SetLastError:=True)> _
    Public Shared Function RegisterHotKey(ByVal hWnd As IntPtr, ByVal id As Integer, _
    ByVal Modifiers As KeyModifiers, ByVal key As Integer) As Boolean
    End Function

    ''' <summary>
    ''' For each key code from &amp;HC1 to &amp;HC5, any existing registration is dropped before
    ''' the key is registered for hWnd, so this window takes the key over. The hotkey id equals
    ''' the key code.
    ''' </summary>
    Public Shared Sub RegisterRecordKey(ByVal hWnd As IntPtr)
        UnregisterFunc1(KeyModifiers.Windows, KeysHardware.Hardware1)
        RegisterHotKey(hWnd, KeysHardware.Hardware1, KeyModifiers.Windows, KeysHardware.Hardware1)

        UnregisterFunc1(KeyModifiers.Windows, KeysHardware.Hardware2)
        RegisterHotKey(hWnd, KeysHardware.Hardware2, KeyModifiers.Windows, KeysHardware.Hardware2)

        UnregisterFunc1(KeyModifiers.Windows, KeysHardware.Hardware3)
        RegisterHotKey(hWnd, KeysHardware.Hardware3, KeyModifiers.Windows, KeysHardware.Hardware3)

        UnregisterFunc1(KeyModifiers.Windows, KeysHardware.Hardware4)
        RegisterHotKey(hWnd, KeysHardware.Hardware4, KeyModifiers.Windows, KeysHardware.Hardware4)

        UnregisterFunc1(KeyModifiers.Windows, KeysHardware.Hardware5)
        RegisterHotKey(hWnd, KeysHardware.Hardware5, KeyModifiers.Windows, KeysHardware.Hardware5)
    End Sub
End Class

''' <summary>
''' Passes WM_HOTKEY to the handler with WParam, which is the hotkey id and so the key code set
''' by RegisterRecordKey. All other messages go to the base class.
''' </summary>
Public Class ButtonMessageWindow
    Inherits MessageWindow
    'Stores the WM_HOTKEY message identifier in a public static field that way its accessible regardless
    'of the current message window that is being referenced        
    Public Shared WM_HOTKEY As Integer = &H312
    'Stores a reference of the parent class        
    Private handler As HardBtnHandle
    Public Sub New(ByVal handler As HardBtnHandle)
        Me.handler = handler
    End Sub

    'WndProc is overridden to look for the WM_HOTKEY message when it occures it is handled by the hardBtnPressed method        
    Protected Overrides Sub WndProc(ByRef msg As Message)
        Select Case msg.Msg
            Case WM_HOTKEY
                handler.hardBtnPressed(msg.WParam.ToInt32())
            Case Else
                MyBase.WndProc(msg)
        End Select
    End Sub

End Class
