''' <summary>
''' Row of the Article table. The body has no column there and is loaded on demand.
''' </summary>
Public Class ArticleItem

    '<sql>
    '/****** 对象:  表 [Article]    脚本日期: 01/08/2002 22:02:10 ******/
    'CREATE TABLE [Article] 
    '( 
    '[articleId] [int] IDENTITY (1, 1) NOT NULL 	, 
    '[groupId] [int] NOT NULL 	, 
    '[parentId] [int] NOT NULL 	, 
    '[messageId] nvarchar (256) 	NOT NULL 	, 
    '[postDate] datetime 	NOT NULL 	, 
    '[from] nvarchar (256) 	NOT NULL 	, 
    '[subject] nvarchar (256) 	NOT NULL 	, 
    '[isRead] bit NULL 	, 
    'CONSTRAINT [PK_Article] PRIMARY KEY  
    '( 
    '[articleId] 
    ') 
    ')
    Public articleId As Integer
    Public groupId As Integer
    Public parentId As Integer
    Public messageId As String
    Public postDate As Date
    Public from As String
    Public subject As String
    Public isRead As Boolean = False

    Private isBodyLoad As Boolean = False
    Private body As String

    ''' <summary>
    ''' The first call queries the database and caches the result, even Nothing. Later calls never
    ''' query again.
    ''' </summary>
    Public Function loadBodyFromDB() As String
        If isBodyLoad = False Then
            body = DBOper.getBodyFromArticle(articleId)
            isBodyLoad = True
        End If
        Return body
    End Function

    ''' <summary>
    ''' Marking the body as loaded stops loadBodyFromDB from replacing it.
    ''' </summary>
    Public Sub setBody(ByVal body As String)
        Me.body = body
        Me.isBodyLoad = True
    End Sub


End Class
