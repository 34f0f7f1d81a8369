''' <summary>
''' Named integer NNTP reply codes, grouped by first digit: 2xx completes a command, 3xx asks the
''' client to send more, 4xx refuses the request and 5xx reports a command or access error.
''' </summary>
Public Class ResponseCode

    ''' <summary>
    ''' 200 and 201 differ only in the third digit, which Session.forceStart reads to set
    ''' isPostingAllowed.
    ''' </summary>
    Public Shared ReadOnly Server_Ready_Post_Allow As Integer = 200
    Public Shared ReadOnly Server_Ready_Post_Deny As Integer = 201
    Public Shared ReadOnly Slave_Status_Noted As Integer = 202
    Public Shared ReadOnly Connection_Close As Integer = 205

    Public Shared ReadOnly Group_Selected As Integer = 211
    Public Shared ReadOnly Group_List_Follows As Integer = 215

    ''' <summary>
    ''' The 22x replies introduce article retrieval; Session.getArticleHeader accepts any of them by
    ''' matching the prefix "22".
    ''' </summary>
    Public Shared ReadOnly Retrieve_Article_HeaderAndBody As Integer = 220
    Public Shared ReadOnly Retrieve_Article_Header As Integer = 221
    Public Shared ReadOnly Retrieve_Article_Body As Integer = 222
    Public Shared ReadOnly Retrieve_Article_Request As Integer = 223

    Public Shared ReadOnly Article_List_Follows As Integer = 230
    Public Shared ReadOnly New_Group_List_Follows As Integer = 231
    Public Shared ReadOnly Article_Transfer_OK As Integer = 235
    Public Shared ReadOnly Aritcle_Post_OK As Integer = 240

    ''' <summary>
    ''' Continuation replies: after one of these the client sends the article text, ending with a
    ''' "." line.
    ''' </summary>
    Public Shared ReadOnly Send_Article_Transfer As Integer = 335
    Public Shared ReadOnly Send_Article_Post As Integer = 340

    Public Shared ReadOnly Service_Discontinue As Integer = 400
    Public Shared ReadOnly No_Such_Group As Integer = 411
    Public Shared ReadOnly No_Group_Selected As Integer = 412

    Public Shared ReadOnly No_Current_Article_Selected As Integer = 420
    Public Shared ReadOnly No_Next_Article_In_Group As Integer = 421
    Public Shared ReadOnly No_Prev_Article_In_Group As Integer = 422
    Public Shared ReadOnly No_Article_Number_In_Group As Integer = 423
    Public Shared ReadOnly No_Article_Found As Integer = 430
    Public Shared ReadOnly Article_Not_Wanted As Integer = 435
    Public Shared ReadOnly Transfer_Failed As Integer = 436
    Public Shared ReadOnly Article_Rejected As Integer = 437

    Public Shared ReadOnly Post_No_Allow As Integer = 440
    Public Shared ReadOnly Post_Failed As Integer = 441

    ''' <summary>
    ''' Session.validateResponse maps 500 to Errs.CLOSEDCONNECTION and 502 to Errs.ACCESSDENIED.
    ''' </summary>
    Public Shared ReadOnly Cmd_Not_Recognized As Integer = 500
    Public Shared ReadOnly Cmd_Syntax_Error As Integer = 501

    Public Shared ReadOnly Access_Deny As Integer = 502
    Public Shared ReadOnly Program_Fault As Integer = 503
End Class
