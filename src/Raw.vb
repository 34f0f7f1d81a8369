' Speaks the NNTP text protocol over one TCP socket. connect opens the socket, wraps it in a line
' reader and writer, and returns the server greeting. Every other command goes through
' sendCommand, which writes one line and reads back one status line, so multi-line replies stay on
' the stream for the caller to pull with readMore. Results come back as RawResponse objects
' holding an Errs code and the raw server line; post instead drives the whole POST exchange and
' returns an Errs code. All commands need connect to have succeeded first, because the reader and
' writer are created there.
Imports System.Net.Sockets
Imports System.IO

Public Class Raw

    Private socket As Socket
    Private stream As NetworkStream
    Dim buffers(51200) As Byte

    Private inputStream As System.IO.StreamReader
    Private outputStream As System.IO.StreamWriter
    Dim enc As System.Text.Encoding

    Public Shared ReadOnly LIST_NONE As String = ""
    Public Shared ReadOnly LIST_ACTIVE As String = "ACTIVE"
    Public Shared ReadOnly LIST_ACTIVE_TIMES As String = "ACTIVE.TIMES"
    Public Shared ReadOnly LIST_DISTRIBUTIONS As String = "DISTRIBUTIONS"
    Public Shared ReadOnly LIST_NEWSGROUPS As String = "NEWSGROUPS"
    Public Shared ReadOnly LIST_SUBSCRIPTIONS As String = "SUBSCRIPTIONS"
    Public Shared ReadOnly LIST_DISTRIBUTION_PATS As String = "DISTRIB.PATS"
    Public Shared ReadOnly LIST_OVERVIEW_FMT As String = "OVERVIEW.FMT"

    Public Shared USER_KEY As String = "USER"
    Public Shared PASS_KEY As String = "PASS"

    Public Shared BY_ARTICLEID As Integer = 1
    Public Shared BY_ARTICLENUMBER As Integer = 2


    Public Function authinfo(ByVal key As String, ByVal value As String) As RawResponse
        ' In Visual Basic a string equal to Nothing also matches "", so an empty key or value is
        ' rejected the same way.
        If key = Nothing Then
            authinfo = New RawResponse
            authinfo.setValue(Errs.INVALID_PARAMETER, "Key can not be nothing")
            Return authinfo
        End If

        If (key <> USER_KEY) And (key <> PASS_KEY) Then
            authinfo = New RawResponse
            authinfo.setValue(Errs.INVALID_PARAMETER, "Key must be USER_KEY or PASS_KEY")
            Return authinfo
        End If
        If value = Nothing Then
            authinfo = New RawResponse
            authinfo.setValue(Errs.INVALID_PARAMETER, "Value can not be nothing")
            Return authinfo
        End If
        Dim cmd As String = "AUTHINFO " & key & " " & value
        Try
            authinfo = sendCommand(cmd)
        Catch ex As IOException
            authinfo = New RawResponse
            authinfo.setValue(Errs.EXCEPTION, "Exception thrown in [authinfo]")
        End Try
    End Function

    Public Function body(ByVal id As String) As RawResponse
        Dim cmd As String = "BODY " & id
        ' Only the status line is read here; the body lines, up to the terminating '.' line, must
        ' be read with readMore.
        Dim response As RawResponse = sendCommand(cmd)
        Return response
    End Function

    Public Function connect(ByVal hostname As String, ByVal port As Integer, ByVal enc As Text.Encoding) As RawResponse
        Me.enc = enc

        Dim response As RawResponse = New RawResponse

        Dim serverResponse As String = ""
        Try
            ' These argument checks return before any socket is created.
            If hostname = Nothing Then

                response.setValue(Errs.NOHOSTNAME, "")
                Return response

            ElseIf port <= 0 Then

                response.setValue(Errs.INVALIDPORT, "")
                Return response

            End If

            socket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)

            Dim ip As System.Net.IPAddress

            ' Any lookup failure is reported as SOCKET_ERROR. Only the first address in the list
            ' is tried; a numeric address is used as it is, with no lookup.
            Try
                If Util.isIPAddress(hostname) Then
                    ip = System.Net.IPAddress.Parse(hostname)
                Else
                    ip = System.Net.Dns.GetHostByName(hostname).AddressList(0)
                End If
            Catch ex As Exception
                response.setValue(Errs.SOCKET_ERROR, "")
                Return response
            End Try

            Dim ipe As System.Net.IPEndPoint = New System.Net.IPEndPoint(ip, port)

            Try
                ' The connect runs asynchronously and is polled after 3, 6 and 9 seconds, so a
                ' call always waits at least 3 seconds. A server that accepts after 4 seconds is
                ' seen at the second check, and one slower than 9 seconds gives SOCKET_ERROR.
                socket.BeginConnect(ipe, Nothing, Nothing)
                Threading.Thread.Sleep(3000)

                If Not socket.Connected Then
                    Threading.Thread.Sleep(3000)
                    If Not socket.Connected Then
                        Threading.Thread.Sleep(3000)
                        If Not socket.Connected Then
                            response.setValue(Errs.SOCKET_ERROR, "")
                            Return response
                        End If
                    End If
                End If

            Catch ex As Exception
                response.setValue(Errs.SOCKET_ERROR, "")
                Return response
            End Try

            ' The stream owns the socket, so closing the stream also closes the socket.
            stream = New NetworkStream(socket, FileAccess.ReadWrite, True)
            inputStream = New System.IO.StreamReader(stream, Util.getCurrentEncoding())
            outputStream = New System.IO.StreamWriter(stream, Util.getCurrentEncoding())

            ' The greeting is returned under Errs.OK without any check of its status code; the
            ' caller must read the code from the line.
            serverResponse = readLine()

            response.setValue(Errs.OK, serverResponse)

        Catch ioe As IOException

            response.setValue(Errs.SOCKET_ERROR, "Unable to connect to " & hostname & " " & port)
        End Try

        Return response

    End Function

    Public Function group(ByVal groupName As String) As RawResponse
        Dim cmd As String = "GROUP " & groupName
        Dim response As RawResponse = sendCommand(cmd)
        Return response
    End Function

    Public Function head(ByVal id As String) As RawResponse
        Dim cmd As String = "HEAD " & id
        Dim response As RawResponse = sendCommand(cmd)
        Return response
    End Function

    Public Function help() As RawResponse
        Dim cmd As String = "HELP"
        Dim response As RawResponse = sendCommand(cmd)
        Return response
    End Function

    Public Function list(ByVal type As String, ByVal wildmat As String) As RawResponse
        Dim cmd As String = "LIST"
        ' An empty or Nothing type sends a bare LIST, and any wildmat is then dropped.
        If type <> LIST_NONE Then
            cmd = cmd & " " & type
            If wildmat <> Nothing Then
                cmd = cmd & " " & wildmat
            End If
        End If
        Dim response As RawResponse = sendCommand(cmd)
        Return response
    End Function

    Public Function listgroup(ByVal groupName As String) As RawResponse
        Dim cmd As String = "LISTGROUP"
        If groupName <> Nothing Then
            cmd = cmd & " " & groupName
        End If
        Dim response As RawResponse = sendCommand(cmd)
        Return response
    End Function

    Public Function mode_reader() As RawResponse
        Dim cmd As String = "MODE READER"
        Dim response As RawResponse = sendCommand(cmd)
        Return response
    End Function

    Public Function newgroups(ByVal lastCheck As Date, ByVal isGMT As Boolean, ByVal distributionList As String) As RawResponse
        ' The date goes out as two-digit year, month and day, a space, then 24-hour hours, minutes
        ' and seconds. isGMT only appends the GMT token and does not convert lastCheck.
        Dim cmd As String = "NEWGROUPS " & lastCheck.ToString("yyMMdd HHmmss")
        If (isGMT) Then
            cmd = cmd & " GMT"
        End If
        If distributionList <> Nothing Then
            cmd = cmd & " " & distributionList
        End If
        Dim response As RawResponse = sendCommand(cmd)
        Return response
    End Function

    Public Function newNews(ByVal groupName As String, ByVal lastCheck As Date, ByVal isGMT As Boolean, ByVal distributionList As String) As RawResponse
        ' Uses the same date format and GMT rule as newgroups, with the group argument placed
        ' first.
        Dim cmd As String = "NEWNEWS " & groupName & " " & lastCheck.ToString("yyMMdd HHmmss")
        If (isGMT) Then
            cmd = cmd & " GMT"
        End If
        If distributionList <> Nothing Then
            cmd = cmd & " " & distributionList
        End If
        Dim response As RawResponse = sendCommand(cmd)
        Return response
    End Function

    Public Function quit() As RawResponse
        Dim cmd As String = "QUIT"
        Dim response As RawResponse = sendCommand(cmd)
        Return response
    End Function

    Public Function readMore() As RawResponse
        Dim r As RawResponse = New RawResponse()
        Try
            ' Unlike sendCommand, an end-of-stream Nothing comes back under Errs.OK, so a loop
            ' over a multi-line reply must test for Nothing as well as for the '.' terminator.
            Dim serverResponse As String = readLine()
            r.setValue(Errs.OK, serverResponse)
        Catch ioe As IOException
            r.setValue(Errs.SOCKET_ERROR, "Unable to read next response")
        End Try
        Return r
    End Function

    Public Function sendCommand(ByVal command As String) As RawResponse
        Dim errorResponse As RawResponse = New RawResponse()
        Try
            ' The Flush inside writeLine pushes the command out before readLine blocks for the
            ' reply.
            writeLine(command)
            Dim serverResponse As String = readLine()
            ' Nothing means the stream has ended; because Visual Basic treats "" as Nothing, an
            ' empty reply line also lands here.
            If serverResponse = Nothing Then
                errorResponse.setValue(Errs.SOCKET_ERROR, "Unable to read response")
            Else
                errorResponse.setValue(Errs.OK, serverResponse)
            End If
        Catch ioe As IOException
            ' Any IOException, from either the write or the read, is reported with this one
            ' message.
            errorResponse.setValue(Errs.SOCKET_ERROR, "Unable to send request")
        End Try
        Return errorResponse
    End Function

    Public Function xgtitle(ByVal match As String) As RawResponse
        Dim cmd As String = "XGTITLE"
        If match <> Nothing Then
            cmd = cmd & " " & match
        End If
        Dim response As RawResponse = sendCommand(cmd)
        Return response
    End Function


    Public Function xhdr(ByVal headerLine As String, ByVal articleRange As String) As RawResponse
        Dim cmd As String = "XHDR " & headerLine
        If articleRange <> Nothing Then
            cmd = cmd & " " & articleRange
        End If
        Dim response As RawResponse = sendCommand(cmd)
        Return response
    End Function

    Public Function xindex(ByVal groupName As String) As RawResponse
        Dim cmd As String = "XINDEX " & groupName
        Dim response As RawResponse = sendCommand(cmd)
        Return response
    End Function


    Public Function xover(ByVal articleRange As String) As RawResponse
        Dim cmd As String = "XOVER"
        If articleRange <> Nothing Then
            cmd = cmd & " " & articleRange
        End If
        Dim response As RawResponse = sendCommand(cmd)
        Return response
    End Function

    Public Function xpat(ByVal headerLine As String, ByVal articleRange As String, ByVal pattern As String) As RawResponse
        ' No part is optional here; all three are joined with single spaces as given.
        Dim cmd As String = "XPAT " & headerLine & " " & articleRange & " " & pattern
        Dim response As RawResponse = sendCommand(cmd)
        Return response
    End Function



    Private Function readLine() As String
        ' ReadLine strips the line terminator and returns Nothing at end of stream.
        Dim response As String = inputStream.ReadLine()
        Return response
    End Function

    Private Sub writeLine(ByVal line As String)
        ' StreamWriter ends the line with its NewLine setting, which is Environment.NewLine unless
        ' changed.
        outputStream.WriteLine(line)
        outputStream.Flush()
    End Sub

    Public Function post(ByRef from As String, ByRef newsgroups As String, ByRef References As String, ByRef subject As String, ByRef body As String) As Integer
        Dim errorResponse As String = ""
        post = Errs.POST_ERROR
        Dim cmd As String = "POST"
        Dim response As RawResponse = sendCommand(cmd)
        ' The article may be sent only after the server answers 340 to POST; any other reply
        ' returns POST_ERROR with nothing more written.
        If response.getErrorValue() = Errs.OK And response.getServerResponse().StartsWith("340") Then
            ' These writes are not wrapped in a Try, so an IOException here reaches the caller of
            ' post.
            writeLine("From: " & from)
            writeLine("Newsgroups: " & newsgroups)
            ' References is omitted when it is Nothing or empty.
            If Not (References Is Nothing) And Not "".Equals(References) Then writeLine("References: " & References)
            writeLine("Subject: " & subject)
            ' The empty line separates the header fields from the body.
            writeLine("")
            If Util.isBlankOrNull(body) = False Then
                Dim lines() As String = New System.Text.RegularExpressions.Regex(Constant.NewLine).Split(body)
                Dim i As Integer
                For i = 0 To lines.Length - 1
                    ' A body line that is exactly '.' is sent as '..' so the server does not take
                    ' it as the end marker.
                    If Not ".".Equals(lines(i)) Then
                        writeLine(lines(i))
                    Else
                        writeLine("..")
                    End If
                Next
            End If
            ' A lone '.' ends the article, and the status line read back must start with 240 for
            ' success.
            response = sendCommand(".")
            If response.getErrorValue() = Errs.OK And response.getServerResponse().StartsWith("240") Then
                post = Errs.OK
            End If
        End If
    End Function

End Class
