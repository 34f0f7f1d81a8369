''' <summary>
''' Holds one reply from the Raw layer: a transport error value and the server's text line, set
''' together by setValue; Session checks the error value before reading the text.
''' </summary>
Public Class RawResponse
    Private errorValue As Integer
    Private serverResponse As String

    Public Function getErrorValue() As Integer
        Return errorValue
    End Function

    Public Function getServerResponse() As String
        Return serverResponse
    End Function

    Public Sub setValue(ByVal errorValue As Integer, ByVal response As String)
        Me.errorValue = errorValue
        Me.serverResponse = response
    End Sub

    ''' <summary>
    ''' Parses the first three characters, so "211 42 1 42 misc" gives 211; a blank, too-short or
    ''' non-numeric reply gives -1.
    ''' </summary>
    Public Function getResponseCode() As Integer
        If (Not Util.isBlankOrNull(serverResponse) AndAlso serverResponse.Length >= 3) Then
            Try
                Return (CInt(serverResponse.Substring(0, 3)))
            Catch ignore As Exception

            End Try
        End If
        Return -1

    End Function
End Class
