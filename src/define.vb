''' <summary>
''' Shared constants: group sync levels stored as bytes 0 to 2, and one-character status codes for
''' saved post articles.
''' </summary>
Public Class define
    Public Shared Group_SyncState_None As Byte = 0
    Public Shared Group_SyncState_Subject As Byte = 1
    Public Shared Group_SyncState_BodyAndSubject As Byte = 2

    Public Shared ReadOnly SavePostArticle_Status_Outbox As Char = "o"c
    Public Shared ReadOnly SavePostArticle_Status_Draft As Char = "s"c
    Public Shared ReadOnly SavePostArticle_Status_Send As Char = "p"c
    Public Shared ReadOnly SavePostArticle_Status_New As Char = "n"c
    Public Shared ReadOnly SavePostArticle_Status_Reply As Char = "r"c
End Class
