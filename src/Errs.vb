''' <summary>
''' Numeric result codes returned by the header, body and protocol classes; OK (0) is success and
''' each other value names one kind of failure.
''' </summary>
Public Class Errs

    Public Shared ReadOnly OK As Integer = 0
    Public Shared ReadOnly NOHOSTNAME As Integer = 1
    Public Shared ReadOnly INVALIDPORT As Integer = 2
    Public Shared ReadOnly INVALIDRESPONSE As Integer = 3
    Public Shared ReadOnly EXCEPTION As Integer = 4
    Public Shared ReadOnly GROUPDOESNOTEXIST As Integer = 5
    Public Shared ReadOnly GENERALERROR As Integer = 6
    Public Shared ReadOnly ACCESSDENIED As Integer = 7
    Public Shared ReadOnly CLOSEDCONNECTION As Integer = 8
    ''' <summary>
    ''' setFromHeadResponse logs this code as a field update and resets it to OK.
    ''' </summary>
    Public Shared ReadOnly HEADER_FIELD_CHANGED As Integer = 9
    Public Shared ReadOnly HEADER_FIELD_DOESNOT_EXIST As Integer = 10
    Public Shared ReadOnly SOCKET_ERROR As Integer = 11
    Public Shared ReadOnly INVALID_PARAMETER As Integer = 12
    Public Shared ReadOnly POST_ERROR As Integer = 13

End Class
