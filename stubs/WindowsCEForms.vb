' Stand-in for Microsoft.WindowsCE.Forms (the .NET Compact Framework's device forms library),
' with only the members TalmeZo uses: InputPanel, MessageWindow and Message.
Imports System.Collections.Generic

Namespace Microsoft.WindowsCE.Forms

    ''' <summary>The soft input panel; the forms only hold one.</summary>
    Public Class InputPanel
        Inherits System.ComponentModel.Component
    End Class

    ''' <summary>A window message as the device delivers it.</summary>
    Public Structure Message
        Public HWnd As IntPtr
        Public Msg As Integer
        Public WParam As IntPtr
        Public LParam As IntPtr

        Public Shared Function Create(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wparam As IntPtr, ByVal lparam As IntPtr) As Message
            Dim m As New Message
            m.HWnd = hWnd
            m.Msg = msg
            m.WParam = wparam
            m.LParam = lparam
            Return m
        End Function
    End Structure

    ''' <summary>
    ''' A window that only receives messages. Each one gets its own handle; SendMessage hands a
    ''' message to the window that owns its handle, as the device does for WM_HOTKEY.
    ''' </summary>
    Public Class MessageWindow
        Implements IDisposable

        Private Shared windows As New Dictionary(Of IntPtr, MessageWindow)
        Private Shared lastHandle As Integer = &H10000
        Private handle As IntPtr

        Public Sub New()
            SyncLock windows
                lastHandle += 1
                handle = New IntPtr(lastHandle)
                windows(handle) = Me
            End SyncLock
        End Sub

        Public ReadOnly Property Hwnd() As IntPtr
            Get
                Return handle
            End Get
        End Property

        Protected Overridable Sub WndProc(ByRef m As Message)
        End Sub

        Public Shared Sub SendMessage(ByRef m As Message)
            Dim target As MessageWindow = Nothing
            SyncLock windows
                windows.TryGetValue(m.HWnd, target)
            End SyncLock
            If target IsNot Nothing Then target.WndProc(m)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            SyncLock windows
                windows.Remove(handle)
            End SyncLock
        End Sub
    End Class

End Namespace
