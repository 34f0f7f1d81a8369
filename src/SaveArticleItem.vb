''' <summary>
''' Row of the saveArticle table. groupName, reference, postDate and subject are NOT NULL there.
''' </summary>
Public Class SaveArticleItem

    '<sql>
    '/****** 对象:  表 saveArticle    脚本日期: 01/08/2002 22:02:10 ******/
    'CREATE TABLE [saveArticle] 
    '( 
    '[saveArticleId] [int] IDENTITY (1, 1) NOT NULL 	, 
    '[groupName] nvarchar (256) 	NOT NULL 	, 
    '[reference] nvarchar (256) 	NOT NULL 	, 
    '[postDate] datetime 	NOT NULL 	, 
    '[subject] nvarchar (256) 	NOT NULL 	, 
    '[body] nvarchar (4000) 	NULL 	, 
    '[status] nchar (1) NULL DEFAULT ('N')	, 
    'CONSTRAINT [PK_saveArticle] PRIMARY KEY  
    '( 
    '[saveArticleId] 
    ') 
    ')

    Public saveArticleId As Integer
    Public groupName As String
    Public reference As String
    Public postDate As Date
    Public subject As String
    Public body As String
    ''' <summary>
    ''' Mirrors the nchar(1) column, which defaults to 'N' in the table definition.
    ''' </summary>
    Public status As Char

End Class
