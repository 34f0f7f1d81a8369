' Keeps an article body as one unparsed string: setFromBodyResponse replaces it and returns
' Errs.OK, while clear and resetBody set it to an empty string.
Imports Errs = TalmeZo.Errs

Public Class ArticleBody

    Private uneditedBody As String


    Public Sub resetBody()
        clear()
    End Sub


    Public Sub clear()
        uneditedBody = ""
    End Sub


    Public Function getUneditedBody() As String
        getUneditedBody = uneditedBody
    End Function

    Public Function setFromBodyResponse(ByVal response As String) As Integer
        Dim errorCode As Integer = Errs.OK
        clear()
        uneditedBody = response
        setFromBodyResponse = errorCode
    End Function

End Class
