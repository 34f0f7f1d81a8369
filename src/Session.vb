' Client session for an NNTP news server that wraps a Raw access object and turns its line replies
' into error codes and collections. Each command method sends one request through nntpAccess,
' checks the transport error value, then checks the reply code's prefix with validateResponse. For
' multi-line replies it keeps calling readMore until a line of "." or an error arrives. Every
' failure path stores server text in lastServerErrorMessage for getLastServerErrorMessage. A new
' session is unconnected: forceStart or tryToStart opens the connection, reads the greeting and
' optionally logs on, and the command methods rely on that open connection until close sends QUIT.
Imports System.Text

Public Class Session

    ' nntp connection info.
    Private info As String

    ' host IP
    Private hostAddress As String

    ' last error message received from the server
    Private lastServerErrorMessage As String

    ' login password
    Private password As String

    ' host port
    Private port As Integer

    ' login user name
    Public userName As String

    ''' <summary>
    ''' Password used by the parameterless forceStart; it is separate from the private password
    ''' field, which logon fills.
    ''' </summary>
    Public passwd As String

    ' is posting allowed by the server
    Public isPostingAllowed As Boolean

    ' AccessCtrl obect.
    Private nntpAccess As Raw

    ' is kept true if the connection was establised to the device.
    Private connected As Boolean = False

    ' encoding
    Private enc As Encoding


    ''' <summary>
    ''' True once forceStart has been entered, whether or not the connection then succeeded.
    ''' </summary>
    Public Function isTryToConnect() As Boolean
        Return tryToConnect
    End Function


    Public Function isConnected() As Boolean
        Return connected
    End Function


    ''' <summary>
    ''' Chains to the other constructors, giving port 119, the standard NNTP port, and ASCII
    ''' encoding.
    ''' </summary>
    Public Sub New(ByVal hostAddress As String)
        Me.New(hostAddress, 119)
    End Sub

    Public Sub New(ByVal hostAddress As String, ByVal port As Integer)
        Me.New(hostAddress, port, Encoding.ASCII)
    End Sub

    ''' <summary>
    ''' Only stores settings and creates the Raw object; no network traffic happens until
    ''' forceStart.
    ''' </summary>
    Public Sub New(ByVal hostAddress As String, ByVal port As Integer, ByVal enc As Encoding)
        ' set the host address and port.
        setHostAddress(hostAddress)
        setPort(port)
        Me.enc = enc

        ' instantiate the nntp access object.
        nntpAccess = New Raw()
    End Sub


    Public Function getAllArticleIDs(ByRef groupName As String, ByRef articleIds As ArrayList, ByVal articleId As Integer) As Integer
        Dim retErrNum As Integer
        Dim retSvrResponse As String = ""

        retErrNum = Errs.OK

        ' A blank or Nothing group name, or a missing list, is rejected before anything is sent.
        If (Util.isBlankOrNull(groupName) OrElse articleIds Is Nothing) Then
            lastServerErrorMessage = "group or articles parameters can not be nothing"
            Return (Errs.INVALID_PARAMETER)
        End If

        ' send the listgroup command
        Dim retObj As RawResponse = nntpAccess.listgroup(groupName)
        retErrNum = retObj.getErrorValue()
        retSvrResponse = retObj.getServerResponse()

        If (retErrNum <> Errs.OK) Then
            lastServerErrorMessage = retSvrResponse
            Return (retErrNum)
        End If

        ' 211 is the group-selected reply; on a mismatch validateResponse has already recorded the
        ' server text.
        retErrNum = Me.validateResponse("211", retSvrResponse)
        If (retErrNum <> Errs.OK) Then
            Return (retErrNum)
        End If

        retObj = nntpAccess.readMore()
        retErrNum = retObj.getErrorValue()
        retSvrResponse = retObj.getServerResponse()

        ' Each data line is one article number converted with CInt; the lone "." line ends the
        ' list.
        While (retErrNum = Errs.OK And (Not retSvrResponse.Equals(".")))
            Dim curNum As Integer = CInt(retSvrResponse)
            If (curNum > articleId) Then
                articleIds.Add(curNum)
            End If

            retObj = nntpAccess.readMore()
            retErrNum = retObj.getErrorValue()
            retSvrResponse = retObj.getServerResponse()
        End While
        ' A read error ends the loop early; numbers already added stay in articleIds.
        If (retErrNum <> Errs.OK) Then
            lastServerErrorMessage = retSvrResponse
        End If
        Return (retErrNum)
    End Function

    ''' <summary>
    ''' Fetches the full group list with LIST. It clears groupList first and adds one Group per
    ''' reply line, parsed by buildFromNewGroupsResponse.
    ''' </summary>
    Public Function getAllGroups(ByRef groupList As ArrayList) As Integer
        Dim retErrNum As Integer
        Dim retSvrResponse As String = ""

        retErrNum = Errs.OK

        groupList.Clear()
        Dim retObj As RawResponse = nntpAccess.list(Raw.LIST_NONE, Nothing)
        retErrNum = retObj.getErrorValue()
        retSvrResponse = retObj.getServerResponse()
        If (retErrNum <> Errs.OK) Then
            lastServerErrorMessage = retSvrResponse
            Return (retErrNum)
        End If

        ' 215 introduces the list; any other reply returns before groupList gets entries.
        retErrNum = Me.validateResponse("215", retSvrResponse)
        If (retErrNum <> Errs.OK) Then
            Return (retErrNum)
        End If
        retObj = nntpAccess.readMore()
        retErrNum = retObj.getErrorValue()
        retSvrResponse = retObj.getServerResponse()
        Dim groupNum As Integer = 0
        While (retErrNum = Errs.OK And (retSvrResponse.CompareTo(".") <> 0))
            Dim rowData As Group = New Group()
            rowData.buildFromNewGroupsResponse(retSvrResponse)
            groupList.Add(rowData)
            retObj = nntpAccess.readMore()
            retErrNum = retObj.getErrorValue()
            retSvrResponse = retObj.getServerResponse()
        End While
        If (retErrNum <> Errs.OK) Then
            lastServerErrorMessage = retSvrResponse
        End If
        Return (retErrNum)
    End Function

    ''' <summary>
    ''' Returns the article body fetched with BODY, with each reply line followed by
    ''' Constant.NewLine. It returns Nothing if the command fails or the reply is not 222. A read
    ''' error partway through returns the lines read so far and sets lastServerErrorMessage.
    ''' </summary>
    Public Function getArticleBody(ByRef id As String) As String
        Dim articleBody As StringBuilder

        Dim retSvrResponse As String = ""
        Dim retErrNum As Integer

        retErrNum = Errs.OK

        Dim retObj As RawResponse = nntpAccess.body(id)
        retErrNum = retObj.getErrorValue()
        retSvrResponse = retObj.getServerResponse()
        If (retErrNum <> Errs.OK) Then
            lastServerErrorMessage = retSvrResponse
            Return Nothing
        End If

        retErrNum = Me.validateResponse("222", retSvrResponse)
        If (retErrNum <> Errs.OK) Then
            Return Nothing
        End If

        articleBody = New StringBuilder()
        While (retErrNum = Errs.OK)
            retObj = nntpAccess.readMore()
            retErrNum = retObj.getErrorValue
            retSvrResponse = retObj.getServerResponse()
            ' Checked before appending so neither the terminator nor a failure's text reaches the
            ' body.
            If (retErrNum <> Errs.OK OrElse retSvrResponse.Equals(".")) Then
                Exit While
            End If
            articleBody.Append(retSvrResponse + Constant.NewLine)
        End While

        If (retErrNum <> Errs.OK) Then
            lastServerErrorMessage = retSvrResponse
        End If

        Return articleBody.ToString()
    End Function


    ''' <summary>
    ''' Loads the article's header lines via HEAD into article.getHeader() and returns an error
    ''' code.
    ''' </summary>
    Public Function getArticleHeader(ByRef article As Article) As Integer
        Dim headerList As ArrayList

        Dim retSvrResponse As String = ""
        Dim retErrNum As Integer

        retErrNum = Errs.OK

        Dim retObj As RawResponse
        ' A positive article number is used when present; otherwise the article is addressed by
        ' its Message-ID header value.
        If (article.getArticleID() > 0) Then
            retObj = nntpAccess.head(CStr(article.getArticleID()))
        Else
            retObj = nntpAccess.head(article.getHeader().getFieldValue(ArticleHeader.MESSAGE_ID))
        End If

        retErrNum = retObj.getErrorValue()
        retSvrResponse = retObj.getServerResponse()
        If (retErrNum <> Errs.OK) Then
            lastServerErrorMessage = retSvrResponse
            Return (retErrNum)
        End If

        ' The prefix "22" accepts any 22x reply, not only 221.
        retErrNum = Me.validateResponse("22", retSvrResponse)
        If (retErrNum <> Errs.OK) Then
            Return (retErrNum)
        End If

        headerList = New ArrayList()
        While (retSvrResponse.CompareTo(".") <> 0 And retErrNum = Errs.OK)
            retObj = nntpAccess.readMore()
            retErrNum = retObj.getErrorValue
            retSvrResponse = retObj.getServerResponse()
            headerList.Add(retSvrResponse)
        End While

        ' setFromHeadResponse runs only when every read succeeded, so a failed read leaves the
        ' header unchanged.
        If (retErrNum <> Errs.OK) Then
            lastServerErrorMessage = retSvrResponse
        Else
            article.getHeader().setFromHeadResponse(headerList, True)
        End If

        Return (retErrNum)
    End Function

    ''' <summary>
    ''' Fetches one header field with XHDR, always addressing the article by its number, unlike
    ''' getArticleHeader.
    ''' </summary>
    Public Function getArticleHeaderField(ByRef article As Article, ByVal fieldName As String) _
           As Integer
        Dim headerList As ArrayList

        Dim retSvrResponse As String = ""
        Dim retErrNum As Integer

        retErrNum = Errs.OK

        Dim retObj As RawResponse = nntpAccess.xhdr(fieldName, CStr(article.getArticleID()))
        retErrNum = retObj.getErrorValue()
        retSvrResponse = retObj.getServerResponse()
        If (retErrNum <> Errs.OK) Then
            lastServerErrorMessage = retSvrResponse
            Return (retErrNum)
        End If

        ' Requires reply 221; the collected lines go to setFromHeadResponse with False, where
        ' getArticleHeader passes True.
        retErrNum = Me.validateResponse("221", retSvrResponse)
        If (retErrNum <> Errs.OK) Then
            Return (retErrNum)
        End If

        headerList = New ArrayList()
        While (retSvrResponse.CompareTo(".") <> 0 And retErrNum = Errs.OK)
            retObj = nntpAccess.readMore()
            retErrNum = retObj.getErrorValue
            retSvrResponse = retObj.getServerResponse()
            headerList.Add(retSvrResponse)
        End While

        If (retErrNum <> Errs.OK) Then
            lastServerErrorMessage = retSvrResponse
        Else
            article.getHeader().setFromHeadResponse(headerList, False)
        End If

        Return (retErrNum)
    End Function

    Public Function getHostAddress() As String
        Return hostAddress
    End Function


    ''' <summary>
    ''' Sends NEWGROUPS for groups created since lastCheck, passing isGMTTime on to Raw. It clears
    ''' groupList first, expects 231 and turns each reply line into a Group.
    ''' </summary>
    Public Function getNewGroups(ByVal lastCheck As Date, ByVal isGMTTime As Boolean, ByRef groupList As ArrayList) As Integer
        Dim retErrNum As Integer
        Dim retSvrResponse As String = ""

        retErrNum = Errs.OK

        groupList.Clear()
        Dim retObj As RawResponse = nntpAccess.newgroups(lastCheck, isGMTTime, Nothing)
        retErrNum = retObj.getErrorValue()
        retSvrResponse = retObj.getServerResponse()
        If (retErrNum <> Errs.OK) Then
            lastServerErrorMessage = retSvrResponse
            Return (retErrNum)
        End If

        retErrNum = Me.validateResponse("231", retSvrResponse)
        If (retErrNum <> Errs.OK) Then
            Return (retErrNum)
        End If
        retObj = nntpAccess.readMore()
        retErrNum = retObj.getErrorValue()
        retSvrResponse = retObj.getServerResponse()

        While (retErrNum = Errs.OK And (retSvrResponse.CompareTo(".") <> 0))
            Dim rowData As Group = New Group()
            rowData.buildFromNewGroupsResponse(retSvrResponse)
            groupList.Add(rowData)
            retObj = nntpAccess.readMore()
            retErrNum = retObj.getErrorValue()
            retSvrResponse = retObj.getServerResponse()
        End While

        If (retErrNum <> Errs.OK) Then
            lastServerErrorMessage = retSvrResponse
        End If

        Return retErrNum
    End Function

    Public Function getPort() As Integer
        Return port
    End Function


    ''' <summary>
    ''' Greeting text without its reply code, set by forceStart; Nothing before a successful
    ''' greeting.
    ''' </summary>
    Public Function getInfo() As String
        Return info
    End Function

    Public Function getLastServerErrorMessage() As String
        Return lastServerErrorMessage
    End Function



    '/**
    ' * Login, if required.
    ' *
    ' * @param      user      String        store username for use in UI
    ' * @param      password  String        store password for use
    ' * @return     int     returned error code or 0 for no error
    ' */
    Private Function logon(ByVal user As String, ByVal password As String) As Integer
        ' The user name and password are stored before anything is sent, so they stay set even
        ' when logon fails.
        Dim retErrNum As Integer
        Dim retSvrResponse As String = ""

        retErrNum = Errs.OK
        ' Overwrites the public userName with the name actually used.
        userName = user
        Me.password = password

        ' send the AUTHINFO USER command

        Dim retObj As RawResponse = nntpAccess.authinfo(Raw.USER_KEY, user)
        retErrNum = retObj.getErrorValue()
        retSvrResponse = retObj.getServerResponse()
        If (retErrNum <> Errs.OK) Then
            lastServerErrorMessage = retSvrResponse
            Return (retErrNum)
        End If

        ' check for 452 "too many connections" issue
        retErrNum = Me.validateResponse("3", retSvrResponse)
        ' USER must draw a 3xx reply asking for the password; any other reply ends logon.
        If (retErrNum <> Errs.OK) Then
            lastServerErrorMessage = retSvrResponse
            Return (retErrNum)
        End If

        ' send the AUTHINFO PASS command
        retObj = nntpAccess.authinfo(Raw.PASS_KEY, password)
        retErrNum = retObj.getErrorValue()
        retSvrResponse = retObj.getServerResponse()
        If (retErrNum <> Errs.OK) Then
            lastServerErrorMessage = retSvrResponse
            Return (retErrNum)
        End If
        ' PASS succeeds on any 2xx reply, and that check's result is the logon result.
        retErrNum = Me.validateResponse("2", retSvrResponse)
        Return retErrNum
    End Function

    '/**
    ' * Reformats response codes.
    ' *
    ' * @param      response  String        server response
    ' * @return server code and error message the array does not contain the
    ' *         server code
    ' */
    Private Function removeCodeFromResponse(ByVal response As String) As String
        ' Drops the three-digit code and the space after it, so "200 news ready" gives "news
        ' ready"; a reply of four characters or fewer yields Nothing.
        Dim retString As String
        If (response.Length > 4) Then
            retString = response.Substring(4)
        End If
        Return retString
    End Function

    '//////////// Session calls related to service brokering
    '/**
    ' * Set a newsgroup to be the active newsgroup. It returns an int error
    ' * value, used to complete the basic error reporting in the GroupManagr.
    ' */
    Public Function setActiveGroup(ByRef group As Group) As Integer
        Dim retErrNum As Integer

        retErrNum = Errs.OK

        ' Sends GROUP; on a 211 reply the Group fills itself from that same reply line via
        ' buildFromGroupResponse.
        Dim retObj As RawResponse = nntpAccess.group(group.getName())
        retErrNum = retObj.getErrorValue()
        Dim retSvrResponse As String = retObj.getServerResponse()

        If (retErrNum <> Errs.OK) Then
            lastServerErrorMessage = retSvrResponse
            Return (retErrNum)
        End If
        retErrNum = Me.validateResponse("211", retSvrResponse)
        If (retErrNum <> Errs.OK) Then
            Return (retErrNum)
        End If

        group.buildFromGroupResponse(retSvrResponse)
        Return (Errs.OK)
    End Function


    Public Sub setHostAddress(ByVal hostAddress As String)
        Me.hostAddress = hostAddress
    End Sub

    Public Sub setPort(ByVal port As Integer)
        Me.port = port
    End Sub


    ''' <summary>
    ''' Set only by forceStart and never reset in this class, so tryToStart makes at most one
    ''' attempt per Session.
    ''' </summary>
    Dim tryToConnect As Boolean = False

    ''' <summary>
    ''' Attempts a connection only if the session is neither connected nor already tried.
    ''' forceStart's error code is discarded and only the connected state is returned; failure
    ''' details are in getLastServerErrorMessage.
    ''' </summary>
    Public Function tryToStart() As Boolean
        If (Not (isConnected() Or isTryToConnect())) Then
            forceStart()
        End If
        Return (isConnected())
    End Function

    ''' <summary>
    ''' Uses the public userName and passwd fields as the credentials.
    ''' </summary>
    Public Function forceStart() As Integer
        Return (forceStart(userName, passwd))
    End Function

    ''' <summary>
    ''' Opens the connection, reads the greeting, records info and posting permission, then logs on
    ''' if a user name is given. connected becomes True only when every step returns Errs.OK.
    ''' </summary>
    Public Function forceStart(ByVal username As String, ByVal password As String) As Integer
        ' Set before the connected check, so even a call on a live session counts as an attempt.
        tryToConnect = True
        Dim retErrNum As Integer

        Dim retSvrResponse As String = ""
        If (isConnected()) Then
            Return (Errs.OK)
        End If

        Dim retObj As RawResponse = nntpAccess.connect(hostAddress, port, enc)
        retErrNum = retObj.getErrorValue()
        retSvrResponse = retObj.getServerResponse()
        If (retErrNum <> Errs.OK) Then
            lastServerErrorMessage = retSvrResponse
            Return (retErrNum)
        End If

        ' Any 2xx greeting is accepted.
        retErrNum = validateResponse("2", retSvrResponse)
        If (retErrNum <> Errs.OK) Then
            Return (retErrNum)
        End If

        info = removeCodeFromResponse(retSvrResponse)
        ' The greeting's third character decides posting: "200" leaves it allowed, while "201" has
        ' "1" there and turns it off.
        If (retSvrResponse.Substring(2, 1) = "1") Then
            isPostingAllowed = False
        Else
            isPostingAllowed = True
        End If

        ' VB compares a string with Nothing as if it were empty, so both Nothing and "" skip logon
        ' and keep the greeting's OK result.
        If (username <> Nothing) Then
            retErrNum = logon(username, password)
        End If

        If (retErrNum = Errs.OK) Then
            connected = True
        End If

        Return (retErrNum)
    End Function

    ''' <summary>
    ''' Sends QUIT and expects 205. connected is cleared once any reply arrives, whatever its code,
    ''' but stays set if Raw reports a transport error.
    ''' </summary>
    Public Function close() As Integer
        Dim retErrNum As Integer
        Dim retSvrResponse As String = ""

        retErrNum = Errs.OK

        Dim retObj As RawResponse = nntpAccess.quit()
        retErrNum = retObj.getErrorValue()
        retSvrResponse = retObj.getServerResponse()

        If (retErrNum <> Errs.OK) Then
            lastServerErrorMessage = retSvrResponse
            Return (retErrNum)
        End If

        retErrNum = Me.validateResponse("205", retSvrResponse)
        connected = False
        Return retErrNum
    End Function


    ''' <summary>
    ''' Matches by prefix, so code "2" accepts 200 to 299 and "22" accepts 220 to 229. On a mismatch
    ''' it records the reply and maps 500 to CLOSEDCONNECTION, 502 to ACCESSDENIED, 411 to
    ''' GROUPDOESNOTEXIST and any other reply to GENERALERROR. For example, code "211" with reply
    ''' "411 no such group" gives GROUPDOESNOTEXIST.
    ''' </summary>
    Private Function validateResponse(ByVal code As String, ByVal response As String) As Integer
        If (Not response.StartsWith(code)) Then
            lastServerErrorMessage = response
            If response.StartsWith("500") Then
                Return Errs.CLOSEDCONNECTION
            Else
                If response.StartsWith("502") Then
                    Return Errs.ACCESSDENIED
                Else
                    If response.StartsWith("411") Then
                        Return Errs.GROUPDOESNOTEXIST
                    End If
                End If
            End If
            Return Errs.GENERALERROR
        End If
        Return Errs.OK
    End Function


    ' send message 
    Public Function post(ByRef from As String, ByRef newsgroups As String, ByVal References As String, _
                         ByVal subject As String, ByVal body As String) As Integer
        ' Returns Raw.post's result unchanged; lastServerErrorMessage is not updated here.
        Return (nntpAccess.post(from, newsgroups, References, subject, body))
    End Function


    ''' <summary>
    ''' Sends NEWNEWS for groupName since lastCheckUTC with distributionList and expects 230. It
    ''' appends each returned line to retSvrArticleIds as a string, without clearing the list.
    ''' </summary>
    Public Function newNews(ByVal groupName As String, ByVal lastCheckUTC As Date, ByVal distributionList As String, _
                            ByRef retSvrArticleIds As ArrayList) As Integer
        Dim retErrNum As Integer = Errs.OK

        If (groupName Is Nothing) Then
            Return Errs.INVALID_PARAMETER
        End If

        If (lastCheckUTC = Nothing) Then
            lastCheckUTC = New Date(0)
        End If

        Dim retObj As RawResponse = nntpAccess.newNews(groupName, lastCheckUTC, True, distributionList)

        ' A transport failure returns its code without recording a server message.
        If (retObj.getErrorValue() <> Errs.OK) Then
            Return (retObj.getErrorValue)
        End If

        retErrNum = validateResponse("230", retObj.getServerResponse())
        If (retErrNum <> Errs.OK) Then
            Return (retErrNum)
        End If

        retObj = nntpAccess.readMore()
        Dim retSvrResponse As String
        While (retObj.getErrorValue() = Errs.OK AndAlso Not retObj.getServerResponse().Equals(".")) ' The end.
            retSvrResponse = retObj.getServerResponse()
            retSvrArticleIds.Add(retSvrResponse)
            retObj = nntpAccess.readMore()
        End While
        ' A read error replaces the OK result with its code and keeps the lines already appended.
        If (retObj.getErrorValue() <> Errs.OK) Then
            retErrNum = retObj.getErrorValue()
            lastServerErrorMessage = retObj.getServerResponse()
        End If
        Return (retErrNum)
    End Function

End Class
