Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' Session against the INN server: misc.test keeps growing across runs, so every check uses a
''' unique subject and numbers read first.
''' </summary>
Public Class SessionTests

    ''' <summary>
    ''' misc.test keeps every article ever posted, so tests find their own articles by unique
    ''' subjects or Message-IDs.
    ''' </summary>
    Private Const TestGroup As String = "misc.test"

    ''' <summary>A session on the open port, already connected.</summary>
    Private Function openSession() As Session
        Dim s As New Session(Host, OpenPort)
        ' Asserting here makes every test that uses this helper fail at connect time instead of
        ' later.
        Assert.Equal(Errs.OK, s.forceStart())
        Return s
    End Function

    ''' <summary>
    ''' Looks at the newest articles of misc.test (LISTGROUP, then HEAD by number) for one whose
    ''' header field has the given value; returns its article number, or 0.
    ''' </summary>
    Private Function findArticle(ByVal s As Session, ByVal field As String, ByVal value As String) As Integer
        Dim ids As New ArrayList
        ' From number 0, so every article number in the group is listed.
        Assert.Equal(Errs.OK, s.getAllArticleIDs(TestGroup, ids, 0))
        ' Walks back from the last number over at most 50 entries. With 120 numbers it checks
        ' indexes 119 down to 70. With 30 numbers it checks all of them. With none the loop never
        ' runs.
        For i As Integer = ids.Count - 1 To Math.Max(0, ids.Count - 50) Step -1
            Dim a As New Article(CInt(ids(i)))
            ' AndAlso skips the comparison when HEAD fails, so a number the server can't serve is
            ' passed over.
            If s.getArticleHeader(a) = Errs.OK AndAlso value = a.getHeader().getFieldValue(field) Then
                Return CInt(ids(i))
            End If
        Next
        ' 0 is never a valid article number, so callers check that the result is greater than 0.
        Return 0
    End Function

    <Fact>
    Public Sub ConnectsListsGroupsAndReportsMissingGroup()
        Dim s As New Session(Host, OpenPort)
        Assert.Equal(Errs.OK, s.forceStart())
        Assert.True(s.isConnected())
        ' The open port is expected to greet with a reply that allows posting.
        Assert.True(s.isPostingAllowed)

        Dim groups As New ArrayList
        ' The leftover entry checks that getAllGroups clears the list before filling it.
        groups.Add("left over")
        Assert.Equal(Errs.OK, s.getAllGroups(groups))
        Dim names As New Generic.List(Of String)
        For Each g As Group In groups
            names.Add(g.getName())
        Next
        Assert.Contains("misc.test", names)
        Assert.Contains("misc.demo", names)
        Assert.DoesNotContain("left over", names)
        ' names was filled in the same order as groups, so an index in one finds the matching
        ' Group in the other.
        Dim test As Group = CType(groups(names.IndexOf("misc.test")), Group)
        Assert.True(test.getPostingAllowed())

        Dim ids As New ArrayList
        ' A missing group gives GROUPDOESNOTEXIST, leaves the list empty and keeps the server's
        ' 411 reply text.
        Assert.Equal(Errs.GROUPDOESNOTEXIST, s.getAllArticleIDs("no.such.group", ids, 0))
        Assert.Empty(ids)
        Assert.StartsWith("411", s.getLastServerErrorMessage())
        ' the session is still usable after the error
        Assert.Equal(Errs.OK, s.getAllArticleIDs(TestGroup, ids, 0))
        s.close()
    End Sub

    <Fact>
    Public Sub ArticleIdsAreOnlyThoseAboveTheGivenNumber()
        ' Two fresh posts make sure the group has at least two numbers.
        postRaw(TestGroup, "ids " & Guid.NewGuid().ToString("N"), "one")
        postRaw(TestGroup, "ids " & Guid.NewGuid().ToString("N"), "two")
        Dim s As Session = openSession()
        Dim all As New ArrayList
        Assert.Equal(Errs.OK, s.getAllArticleIDs(TestGroup, all, 0))
        Assert.True(all.Count >= 2)

        ' n is the second-to-last number, so at least the last number lies above it. For example,
        ' with {5, 8, 9}, n is 8 and the expected list is {9}.
        Dim n As Integer = CInt(all(all.Count - 2))
        Dim above As New ArrayList
        Assert.Equal(Errs.OK, s.getAllArticleIDs(TestGroup, above, n))
        Dim expected As New ArrayList
        For Each id As Integer In all
            If id > n Then expected.Add(id)
        Next
        Assert.NotEmpty(expected)
        ' The result must match the filtered full list in both content and order, not only in
        ' having numbers above n.
        Assert.Equal(expected.ToArray(), above.ToArray())
        For Each id As Integer In above
            Assert.True(id > n)
        Next
        s.close()
    End Sub

    <Fact>
    Public Sub HeaderByNumberAndByMessageIdAndBodyByMessageId()
        Dim subject As String = "head " & Guid.NewGuid().ToString("N")
        Dim refs As String = "<p1@talmezo.test> <p2@talmezo.test>"
        ' Two Message-IDs in References let the test check how getParentMessageID splits them.
        Dim messageId As String = postRaw(TestGroup, subject, "first line" & vbCrLf & "second line", refs)
        Dim s As Session = openSession()

        ' The number is looked up by the Message-ID that postRaw set, so the HEAD by number below
        ' reads this exact article.
        Dim number As Integer = findArticle(s, ArticleHeader.MESSAGE_ID, messageId)
        Assert.True(number > 0)
        Dim byNumber As New Article(number)
        Assert.Equal(Errs.OK, s.getArticleHeader(byNumber))
        Assert.Equal(subject, byNumber.getHeader().getFieldValue(ArticleHeader.SUBJECT))
        Assert.Equal("Tester <tester@talmezo.test>", byNumber.getHeader().getFieldValue(ArticleHeader.FROM))
        Assert.Equal(refs, byNumber.getHeader().getFieldValue(ArticleHeader.REFERENCES))
        ' The References value is split at the space into one entry for each parent, in the same
        ' order.
        Assert.Equal(New String() {"<p1@talmezo.test>", "<p2@talmezo.test>"}, byNumber.getHeader().getParentMessageID())

        ' An Article built from a Message-ID string asks for the header by ID instead of by
        ' number.
        Dim byId As New Article(messageId)
        Assert.Equal(Errs.OK, s.getArticleHeader(byId))
        Assert.Equal(subject, byId.getHeader().getFieldValue(ArticleHeader.SUBJECT))
        Assert.Equal("Tester <tester@talmezo.test>", byId.getHeader().getFieldValue(ArticleHeader.FROM))
        Assert.Equal(refs, byId.getHeader().getFieldValue(ArticleHeader.REFERENCES))
        Assert.Equal(messageId, byId.getHeader().getFieldValue(ArticleHeader.MESSAGE_ID))
        Assert.Contains(TestGroup, byId.getHeader().getGroups())

        ' The body comes back with Constant.NewLine after each line, including the last one.
        Assert.Equal("first line" & Constant.NewLine & "second line" & Constant.NewLine, s.getArticleBody(messageId))
        ' An unknown Message-ID gives Nothing instead of an error code.
        Assert.Null(s.getArticleBody("<missing-" & Guid.NewGuid().ToString("N") & "@talmezo.test>"))

        ' XHDR and XPAT name the header after a space
        Assert.Equal(Errs.OK, s.getArticleHeaderField(byNumber, ArticleHeader.SUBJECT))
        Dim r As New Raw
        Assert.Equal(Errs.OK, r.connect(Host, OpenPort, Text.Encoding.ASCII).getErrorValue())
        r.group(TestGroup)
        ' The range "number-number" with pattern "*" names just this article, and the 221 reply
        ' shows the raw XPAT command was accepted.
        Assert.StartsWith("221", r.xpat(ArticleHeader.SUBJECT, number & "-" & number, "*").getServerResponse())
        r.quit()
        s.close()
    End Sub

    <Fact>
    Public Sub NewNewsEndsWithTheErrorWhenTheConnectionDropsMidList()
        ' a server that sends one Message-ID of the list, then resets the connection
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        ' Port 0 lets the system choose a free port, which the session reads back from
        ' LocalEndpoint.
        listener.Start()
        Dim server As New Thread(Sub()
                                     Dim client As Socket = listener.AcceptSocket()
                                     Dim stream As New NetworkStream(client)
                                     Dim writer As New StreamWriter(stream)
                                     writer.AutoFlush = True
                                     ' The 200 greeting gets the session through forceStart.
                                     writer.Write("200 ready" & vbCrLf)
                                     Dim reader As New StreamReader(stream)
                                     ' The NEWNEWS command line is read and ignored. Only the
                                     ' reply matters to the test.
                                     reader.ReadLine()
                                     ' A 230 reply and one Message-ID with no closing "." line, so
                                     ' the client is still inside the list.
                                     writer.Write("230 list follows" & vbCrLf & "<a@x.test>" & vbCrLf)
                                     Thread.Sleep(500)
                                     ' A linger of zero seconds makes Close reset the connection
                                     ' instead of shutting it down in order.
                                     client.LingerState = New LingerOption(True, 0)
                                     client.Close()
                                     listener.Stop()
                                 End Sub)
        server.Start()
        Dim s As New Session(Host, CType(listener.LocalEndpoint, IPEndPoint).Port)
        Assert.Equal(Errs.OK, s.forceStart())
        Dim ids As New ArrayList
        Dim result As Object = Nothing
        ' newNews runs on a background thread so that a read that never ends can't hang the test.
        ' The ten-second Join catches that case.
        Dim reading As New Thread(Sub()
                                      Try
                                          result = s.newNews(TestGroup, DateTime.UtcNow, Nothing, ids)
                                      Catch ex As Exception
                                          ' A thrown exception is kept as the result, so it fails
                                          ' the equality check below instead of escaping the
                                          ' thread.
                                          result = ex
                                      End Try
                                  End Sub)
        reading.IsBackground = True
        reading.Start()
        Assert.True(reading.Join(10000))
        Assert.Equal(Errs.SOCKET_ERROR, result)
        ' The one ID read before the reset stays in the list even though the call ends with the
        ' error.
        Assert.Equal(New Object() {"<a@x.test>"}, ids.ToArray())
    End Sub

    <Fact>
    Public Sub PostedArticleIsFoundOnTheServer()
        Dim subject As String = "post " & Guid.NewGuid().ToString("N")
        Dim s As Session = openSession()
        ' a lone "." line must not end the article early
        Dim body As String = "hello" & Constant.NewLine & "." & Constant.NewLine & "after the dot"
        ' The third argument is sent as the References header, as the check on the fetched header
        ' shows.
        Assert.Equal(Errs.OK, s.post("Poster <poster@talmezo.test>", TestGroup, "<parent@talmezo.test>", subject, body))

        Dim number As Integer = findArticle(s, ArticleHeader.SUBJECT, subject)
        Assert.True(number > 0)
        Dim a As New Article(number)
        Assert.Equal(Errs.OK, s.getArticleHeader(a))
        Assert.Equal("Poster <poster@talmezo.test>", a.getHeader().getFieldValue(ArticleHeader.FROM))
        Assert.Equal("<parent@talmezo.test>", a.getHeader().getFieldValue(ArticleHeader.REFERENCES))
        Dim text As String = s.getArticleBody(a.getHeader().getFieldValue(ArticleHeader.MESSAGE_ID))
        ' Only the start and the end are checked. The ending shows that the article went on past
        ' the lone dot line.
        Assert.StartsWith("hello" & Constant.NewLine, text)
        Assert.EndsWith(Constant.NewLine & "after the dot" & Constant.NewLine, text)
        s.close()
    End Sub

    <Fact>
    Public Sub LogsInWithStoredUserNameAndPassword()
        ' the fields are set the way DBOper.getServers sets them
        Dim s As New Session(Host, AuthPort)
        ' The user name and password are set before forceStart, because logging in is part of
        ' connecting on the auth port.
        s.userName = "tester"
        s.passwd = "secret"
        Assert.Equal(Errs.OK, s.forceStart())
        Assert.True(s.isConnected())
        Dim groups As New ArrayList
        Assert.Equal(Errs.OK, s.getAllGroups(groups))
        ' A group list that comes back after login shows that the session is really logged in.
        Assert.Contains(groups.ToArray(), Function(g) CType(g, Group).getName() = "misc.test")
        s.close()

        Dim wrong As New Session(Host, AuthPort)
        wrong.userName = "tester"
        wrong.passwd = "not-the-password"
        ' A wrong password makes forceStart fail and leaves the session disconnected, with the
        ' server's 481 reply kept.
        Assert.NotEqual(Errs.OK, wrong.forceStart())
        Assert.False(wrong.isConnected())
        Assert.StartsWith("481", wrong.getLastServerErrorMessage())
    End Sub
End Class
