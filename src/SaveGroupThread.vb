' Adds one group record through DBOper.addGroup. There are two ways to do it: set the fields
' through the constructor and call work, or pass a SaveGroupArg to saveWithArg.
Imports System.Threading
Public Class SaveGroupThread
    Public groupName As String
    Public postingAllowed As Boolean
    Public serverId As Byte

    Public Shared Sub saveWithArg(ByVal arg As Object)
        Dim stArg As SaveGroupArg
        ' Any argument that is not a SaveGroupArg makes this cast throw InvalidCastException.
        stArg = CType(arg, SaveGroupArg)
        DBOper.addGroup(stArg.groupName, stArg.allowPost, stArg.serverId)
    End Sub

    Public Sub New()
    End Sub

    Public Sub New(ByVal groupName As String, ByVal postingAllowed As Boolean, ByVal serverId As Byte)
        Me.groupName = groupName
        Me.postingAllowed = postingAllowed
        Me.serverId = serverId
    End Sub
    Private Sub save()
        DBOper.addGroup(groupName, postingAllowed, serverId)
    End Sub

    Public Sub work()
        ' work returns at once and the insert happens later on its own thread, so the group may
        ' not exist yet when work returns.
        Dim t As New Thread(AddressOf save)
        t.Start()
    End Sub
End Class
