''' <summary>
''' Row of the Server table. The session field has no column in that table.
''' </summary>
Public Class ServerItem
    'CREATE TABLE [Server] 
    '( 
    '[serverId] [int] IDENTITY (1, 1) NOT NULL 	, 
    '[serverName] nvarchar (256) 	NOT NULL 	, 
    '[email] nvarchar (256) NULL 	, 
    '[userDisplayName] nvarchar (256) NULL 	, 
    '[lastCheck] datetime 	NOT NULL 	, 
    '[signature] nvarchar (4000) 	NULL, 
    'CONSTRAINT [PK_Server] PRIMARY KEY  
    '( 
    '[serverId] 
    ') 
    ')

    Public serverId As Integer
    Public serverName As String
    Public email As String
    Public userDisplayName As String
    Public lastCheck As Date
    Public signature As String

    Public session As Session

    Public Overrides Function ToString() As String
        Return serverName
    End Function

    ''' <summary>
    ''' Equality is by serverId alone, and the other fields may differ.
    ''' </summary>
    Public Overrides Function Equals(ByVal value As Object) As Boolean
        If value Is Nothing Then
            Return False
        End If
        If Not (TypeOf value Is ServerItem) Then
            Return False
        End If
        Dim tmpValue As ServerItem = CType(value, ServerItem)
        If tmpValue.serverId = Me.serverId Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
