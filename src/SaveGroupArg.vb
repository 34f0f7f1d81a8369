''' <summary>
''' Holds a group name, posting flag and server id in one object, so all three can travel through a
''' single Object parameter such as the one SaveGroupThread.saveWithArg takes.
''' </summary>
Public Class SaveGroupArg
    Public groupName As String
    Public allowPost As Boolean
    Public serverId As Byte

    Public Sub New(ByVal groupName As String, ByVal allowPost As Boolean, ByVal serverId As Byte)
        Me.groupName = groupName
        Me.allowPost = allowPost
        Me.serverId = serverId
    End Sub
End Class
