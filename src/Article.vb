' Bundles an article number with an ArticleHeader and an ArticleBody, both created along with the
' object, so the getters return usable objects until a setter swaps in another.
Imports Errs = TalmeZo.Errs

Public Class Article

    Public Shared ReadOnly INVALID_ARTICLE_ID As Integer = -1
    Private articleID As Integer = 0
    Private header As ArticleHeader = New ArticleHeader
    Private body As ArticleBody = New ArticleBody

    Public Sub New(ByVal articleID As Integer)
        Me.articleID = articleID
    End Sub

    ''' <summary>
    ''' Built from a message id, the article number stays 0 and the id is stored only as the
    ''' Message-ID header field.
    ''' </summary>
    Public Sub New(ByVal messageId As String)
        header.addField(ArticleHeader.MESSAGE_ID, messageId)
    End Sub

    Public Function getArticleID() As Integer
        getArticleID = articleID
    End Function

    Public Function getBody() As ArticleBody
        getBody = body
    End Function

    Public Function getHeader() As ArticleHeader
        getHeader = header
    End Function

    Public Sub log(ByVal msg As String)
        Console.WriteLine(msg)
    End Sub

    Public Sub setArticleID(ByVal newArticleID As Integer)
        articleID = newArticleID
    End Sub

    Public Sub setBody(ByRef newBody As ArticleBody)
        body = newBody
    End Sub

    Public Sub setHeader(ByRef newItem As ArticleHeader)
        header = newItem
    End Sub

End Class
