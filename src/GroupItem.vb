''' <summary>
''' Row of the Group table. groupId has no IDENTITY, so the code that inserts the row must assign
''' it.
''' </summary>
Public Class GroupItem

    '<sql>
    '/****** 对象:  表 [Group]    脚本日期: 01/08/2002 22:02:10 ******/
    'CREATE TABLE [Group] 
    '( 
    '[groupId] [int] NOT NULL	, 
    '[serverId] [int] NOT NULL	, 
    '[groupName] nvarchar (256) 	NOT NULL 	, 
    '[lastActive] datetime 	NOT NULL 	, 
    '[allowpost] bit 	NOT NULL 	, 
    '[maxSvrArticleId] int	NOT NULL, 
    '[subed] bit 	NOT NULL, 
    '[localCount] [int] NOT NULL,	, 
    'CONSTRAINT [PK_Group] PRIMARY KEY  
    '( 
    '[groupId] 
    ') 
    ')

    Public groupId As Integer
    Public serverId As Integer
    Public groupName As String
    Public lastActive As Date
    Public allowpost As Boolean
    Public maxSvrArticleId As Integer
    Public subed As Boolean
    Public localCount As Integer

    Public Overrides Function Equals(ByVal value As Object) As Boolean

        If value Is Nothing Then
            Return False
        End If

        If Not (TypeOf value Is GroupItem) Then
            Return False
        End If

        Dim retValue As Boolean = False

        Dim tmp As GroupItem = CType(value, GroupItem)
        ' Id 0 never matches by id, so unsaved items match only by name. A case-sensitive name
        ' match counts even when the ids differ.
        If tmp.groupId = Me.groupId AndAlso tmp.groupId <> 0 Then
            retValue = True
        ElseIf tmp.groupName.Equals(Me.groupName) Then
            retValue = True
        End If

        Return retValue

    End Function
End Class
