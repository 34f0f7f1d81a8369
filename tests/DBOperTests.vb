Imports System.Globalization
Imports System.Threading

''' <summary>
''' DBOper against an empty database made by freshStore().
''' </summary>
Public Class DBOperTests

    ''' <summary>Adds a server and returns its id, read back by name.</summary>
    Private Function newServer(ByVal name As String) As Integer
        ' Only the name and host change between calls. The id is read back by name instead of
        ' being assumed, and it must be positive for the row to count as found.
        Assert.True(DBOper.addServer(name, "news." & name & ".test", 119, "", "", "me@x.test", "Me", ""))
        Dim id As Integer = DBOper.getServerIdByName(name)
        Assert.True(id > 0)
        Return id
    End Function

    ''' <summary>Adds a group to the server and returns its id.</summary>
    Private Function newGroup(ByVal serverId As Integer, ByVal name As String) As Integer
        Assert.True(DBOper.addGroup(name, True, serverId))
        ' getOneGroup returns a list. Item 0 is taken because a name is expected once per server,
        ' which GroupIsSubscribedByName checks.
        Return CType(DBOper.getOneGroup(name, serverId)(0), GroupItem).groupId
    End Function

    ''' <summary>Adds an article and returns its id, looked up by Message-ID.</summary>
    Private Function newArticle(ByVal serverId As Integer, ByVal groupId As Integer, ByVal messageId As String, ByVal postDate As DateTime, Optional ByVal body As String = Nothing) As Integer
        Assert.True(DBOper.addArticle(messageId, body, "Author <a@x.test>", groupId, postDate, 0, serverId, "Subject of " & messageId))
        ' getParentArticleId also works as a lookup by Message-ID. It gives 0 for an unknown id,
        ' so a stored article yields its positive articleid.
        Return DBOper.getParentArticleId(messageId)
    End Function

    <Fact>
    Public Sub ServersAreWrittenAndReadBackWithLoginAndSignature()
        freshStore()
        ' The apostrophes in the name and nickname, and the CRLF inside the signature, must come
        ' back exactly as written. Port 1120 is not the usual value, so reading it back shows the
        ' port is stored.
        Assert.True(DBOper.addServer("svr'one", "news.one.test", 1120, "tester", "secret", "me@one.test", "Nick O'Name", "-- " & vbCrLf & "sig line"))
        ' Nothing as the password, and "" as login and signature, must all read back as Nothing
        ' further down.
        Assert.True(DBOper.addServer("plain", "news.two.test", 119, "", Nothing, "you@two.test", "You", ""))
        ' servername is unique
        Assert.False(DBOper.addServer("plain", "other.test", 119, "", "", "a@b.test", "A", ""))
        ' A Nothing filter lists every server. There are two, because the duplicate name was
        ' refused.
        Assert.Equal(2, DBOper.getServers(Nothing).Count)

        ' The filter is a where clause whose ? marks are bound in order to the values that follow
        ' it. SqlCeCommand binds by position only, so the values must be given in the order of the
        ' marks.
        Dim found As ArrayList = DBOper.getServers(" where servername = ?", "svr'one")
        Assert.Equal(1, found.Count)
        Dim one As ServerItem = CType(found(0), ServerItem)
        Assert.Equal(DBOper.getServerIdByName("svr'one"), one.serverId)
        Assert.Equal("svr'one", one.serverName)
        Assert.Equal("news.one.test", one.session.getHostAddress())
        Assert.Equal(1120, one.session.getPort())
        Assert.Equal("tester", one.session.userName)
        Assert.Equal("secret", one.session.passwd)
        ' Posting is expected to be allowed, though addServer takes no such flag.
        Assert.True(one.session.isPostingAllowed)
        Assert.Equal("me@one.test", one.email)
        Assert.Equal("Nick O'Name", one.userDisplayName)
        Assert.Equal("-- " & vbCrLf & "sig line", one.signature)
        ' A server never checked for new groups reads its lastCheck as DateTime.MinValue, not as
        ' an error.
        Assert.Equal(DateTime.MinValue, one.lastCheck)

        ' blank login, password and signature are stored as NULL and come back as Nothing
        Dim two As ServerItem = CType(DBOper.getServers(" where serverid = ?", DBOper.getServerIdByName("plain"))(0), ServerItem)
        Assert.Equal("news.two.test", two.session.getHostAddress())
        Assert.Null(two.session.userName)
        Assert.Null(two.session.passwd)
        Assert.Null(two.signature)
    End Sub

    <Fact>
    Public Sub GroupsAreAddedSubscribedAndListed()
        freshStore()
        Dim svr As Integer = newServer("groups")
        Dim other As Integer = newServer("other")
        Assert.True(DBOper.addGroup("misc.test", True, svr))
        Assert.True(DBOper.addGroup("misc.readonly", False, svr))
        Assert.True(DBOper.addGroup("misc.test", True, other))

        ' Only svr's two groups count. The other server's misc.test is kept apart by serverid.
        Dim all As ArrayList = DBOper.getGroups(" where serverid = ?", svr)
        Assert.Equal(2, all.Count)
        Dim g As GroupItem = CType(DBOper.getGroups(" where serverid = ? and groupname = ?", svr, "misc.test")(0), GroupItem)
        Assert.Equal(svr, g.serverId)
        Assert.Equal("misc.test", g.groupName)
        Assert.True(g.allowpost)
        ' A newly added group starts unsubscribed, with a server article mark of 0 and lastActive
        ' at DateTime.MinValue.
        Assert.False(g.subed)
        Assert.Equal(0, g.maxSvrArticleId)
        Assert.Equal(DateTime.MinValue, g.lastActive)
        Assert.False(CType(DBOper.getGroups(" where serverid = ? and groupname = ?", svr, "misc.readonly")(0), GroupItem).allowpost)

        ' subscribing matches server and name: the other server's misc.test stays unsubscribed
        Assert.True(DBOper.updateGroupSubed(svr, "misc.test", True))
        Assert.True(CType(DBOper.getGroups(" where groupid = ?", g.groupId)(0), GroupItem).subed)
        Assert.False(CType(DBOper.getGroups(" where serverid = ? and groupname = ?", other, "misc.test")(0), GroupItem).subed)
        ' getUnsubGroups works per server. With misc.test now subscribed, misc.readonly is the
        ' single entry.
        Dim unsub As ArrayList = DBOper.getUnsubGroups(svr)
        Assert.Equal(1, unsub.Count)
        Assert.Equal("misc.readonly", CType(unsub(0), GroupItem).groupName)

        Assert.True(DBOper.updateGroupSubed(svr, "misc.test", False))
        ' Unsubscribing puts misc.test back among the unsubscribed, so both groups of svr count
        ' again.
        Assert.Equal(2, DBOper.getUnsubGroups(svr).Count)
    End Sub

    <Fact>
    Public Sub GroupIsSubscribedByName()
        freshStore()
        Dim svr As Integer = newServer("byname")
        Dim other As Integer = newServer("other")
        Assert.True(DBOper.addGroup("misc.demo", True, svr))
        Assert.True(DBOper.addGroup("misc.test", True, svr))
        Assert.True(DBOper.addGroup("misc.demo", True, other))
        ' An unknown name yields an empty list, not Nothing, so callers can test Count directly.
        Assert.Equal(0, DBOper.getOneGroup("no.such.group", svr).Count)

        ' subGroup finds the group by server and name. The third argument is a sync state taken
        ' from define.
        Assert.True(DBOper.subGroup(svr, "misc.demo", define.Group_SyncState_Subject))

        Dim found As ArrayList = DBOper.getOneGroup("misc.demo", svr)
        Assert.Equal(1, found.Count)
        Assert.Equal(svr, CType(found(0), GroupItem).serverId)
        Assert.True(CType(found(0), GroupItem).subed)
        Assert.False(CType(DBOper.getOneGroup("misc.test", svr)(0), GroupItem).subed)
        ' The same name on the other server keeps subed False.
        Assert.False(CType(DBOper.getOneGroup("misc.demo", other)(0), GroupItem).subed)
    End Sub

    <Fact>
    Public Sub ArticlesAreStoredFoundByMessageIdAndBodyUpdated()
        freshStore()
        Dim svr As Integer = newServer("articles")
        Dim grp As Integer = newGroup(svr, "misc.test")
        ' The date has no milliseconds. SqlCeCommand writes a DateTime parameter as text to the
        ' second, for example "2024-03-13 14:05:09", so exact equality after reading back holds
        ' only for whole-second values.
        Dim posted As New DateTime(2024, 3, 13, 14, 5, 9)

        Dim parentId As Integer = newArticle(svr, grp, "<parent@x.test>", posted, "first body")
        Assert.True(parentId > 0)
        ' This reply has no body. Its parentId links it to the first article, and its body must
        ' read back as Nothing.
        Assert.True(DBOper.addArticle("<child@x.test>", Nothing, "Replier", grp, posted.AddHours(1), parentId, svr, "Re: parent"))
        ' the same Message-ID again is refused
        Assert.False(DBOper.addArticle("<parent@x.test>", "other", "Someone", grp, posted, 0, svr, "dup"))
        ' There are two rows, because the duplicate Message-ID added nothing.
        Assert.Equal(2, DBOper.getArticles(Nothing).Count)

        Dim child As ArticleItem = CType(DBOper.getArticles(" where messageid = ?", "<child@x.test>")(0), ArticleItem)
        Assert.Equal(parentId, child.parentId)
        Assert.Equal(grp, child.groupId)
        Assert.Equal("Replier", child.from)
        Assert.Equal("Re: parent", child.subject)
        Assert.Equal("<child@x.test>", child.messageId)
        ' postDate equals the value one hour later only because whole-second values survive the
        ' text storage.
        Assert.Equal(posted.AddHours(1), child.postDate)
        Assert.Null(DBOper.getBodyFromArticle(child.articleId))

        ' getParentArticleId pads the id to the nchar width and finds the stored row
        Assert.Equal(child.articleId, DBOper.getParentArticleId("<child@x.test>"))
        Assert.Equal(0, DBOper.getParentArticleId("<unknown@x.test>"))

        Assert.Equal("first body", DBOper.getBodyFromArticle(parentId))
        ' Line breaks inside a body survive the update. Only the child's row changes, as the
        ' following check on the parent shows.
        Assert.True(DBOper.updateArticleBody(child.articleId, "line 1" & vbCrLf & "line 2"))
        Assert.Equal("line 1" & vbCrLf & "line 2", DBOper.getBodyFromArticle(child.articleId))
        Assert.Equal("first body", DBOper.getBodyFromArticle(parentId))
    End Sub

    <Fact>
    Public Sub ArticlesSavedOnTheirOwnThreadsWhileTheDownloadReadsAreAllStored()
        freshStore()
        Dim svr As Integer = newServer("threads")
        Dim grp As Integer = newGroup(svr, "misc.test")
        ' as in a download, threads read the group's articles while others store articles; the
        ' connection is renewed every 50 calls all the while
        Dim failures As New ArrayList
        ' Eight threads run. Even-numbered ones read the group's Message-ID hash 100 times;
        ' odd-numbered ones add 100 articles each. That makes 4 × 100 = 400 rows at the end.
        Dim threads As New ArrayList
        For n As Integer = 0 To 7
            Dim t As New Thread(Sub(state)
                                    Try
                                        For k As Integer = 1 To 100
                                            If CInt(state) Mod 2 = 0 Then
                                                DBOper.getMessageid_Articleid_Hash(grp)
                                            Else
                                                Assert.True(DBOper.addArticle("<" & CInt(state) & "." & k & "@x.test>", "body", "a", grp, DateTime.Now, 0, svr, "s"))
                                            End If
                                        Next
                                    Catch ex As Exception
                                        ' An assert failing on a worker thread would not fail the
                                        ' test, so every exception is collected and checked after
                                        ' the joins. ArrayList is not thread-safe, hence the lock.
                                        SyncLock failures
                                            failures.Add(ex)
                                        End SyncLock
                                    End Try
                                End Sub)
            ' n is passed in as the thread's state, so each thread works with its own number
            ' rather than the shared loop variable.
            t.Start(n)
            threads.Add(t)
        Next
        ' Every thread must end before the rows are counted.
        For Each t As Thread In threads
            t.Join()
        Next
        Assert.Empty(failures)
        Assert.Equal(400, DBOper.getArticles(Nothing).Count)
    End Sub

    <Fact>
    Public Sub SavedArticleIsUpdatedAndReadBack()
        ' The culture is changed only for this thread and restored in Finally, so later tests on
        ' the same thread get the old one back.
        Dim saved As CultureInfo = Thread.CurrentThread.CurrentCulture
        Try
            ' a day-first culture: the postdate must reach the engine in its own form and read back
            ' unchanged
            Thread.CurrentThread.CurrentCulture = New CultureInfo("en-GB")
            freshStore()
            Dim svr As Integer = newServer("outbox")
            Dim first As New DateTime(2024, 3, 13, 14, 5, 9)
            ' 13 March cannot be read month-first. A date that went through culture-formatted text
            ' the wrong way would fail or change here.
            Assert.True(DBOper.addSaveArticle("<ref@x.test>", "draft body", "misc.test", first, "draft", define.SavePostArticle_Status_Draft, svr))
            ' The empty reference and body must read back as Nothing.
            Assert.True(DBOper.addSaveArticle("", "", "misc.demo", first, "new one", define.SavePostArticle_Status_New, svr))

            Dim item As SaveArticleItem = CType(DBOper.getSaveArticle(" where subject = ?", "draft")(0), SaveArticleItem)
            Assert.Equal("misc.test", item.groupName)
            Assert.Equal("<ref@x.test>", item.reference)
            Assert.Equal("draft body", item.body)
            Assert.Equal(first, item.postDate)
            Assert.Equal(define.SavePostArticle_Status_Draft, item.status)
            Dim blank As SaveArticleItem = CType(DBOper.getSaveArticle(" where status = ?", define.SavePostArticle_Status_New)(0), SaveArticleItem)
            Assert.Null(blank.reference)
            Assert.Null(blank.body)

            Dim later As New DateTime(2025, 11, 25, 21, 30, 45)
            ' The group name passed to the update contains an apostrophe, and it is checked after
            ' reading back.
            Assert.True(DBOper.updateSaveArticle(item.saveArticleId, "posted body", later, "posted", define.SavePostArticle_Status_Send, "misc.o'test"))
            ' The raw column is read through DBOper's own connection. SqlCeCommand.ExecuteReader
            ' returns date columns as their stored text, so the exact stored string can be seen.
            Dim stored As New System.Data.SqlServerCe.SqlCeCommand("select postdate from savearticle where savearticleid = " & item.saveArticleId, DBOper.getConnection())
            Dim text As System.Data.SqlServerCe.SqlCeDataReader = stored.ExecuteReader(Data.CommandBehavior.SingleResult)
            Assert.True(text.Read())
            ' The stored text is the invariant form, not the en-GB "25/11/2025 21:30:45".
            Assert.Equal("2025-11-25 21:30:45", text.GetString(0))
            Dim updated As SaveArticleItem = CType(DBOper.getSaveArticle(" where savearticleid = ?", item.saveArticleId)(0), SaveArticleItem)
            Assert.Equal(later, updated.postDate)
            Assert.Equal("posted", updated.subject)
            Assert.Equal("posted body", updated.body)
            Assert.Equal(define.SavePostArticle_Status_Send, updated.status)
            Assert.Equal("misc.o'test", updated.groupName)
            ' updateSaveArticle takes no reference, so the stored one stays.
            Assert.Equal("<ref@x.test>", updated.reference)

            ' a blank subject or body leaves the stored one
            Assert.True(DBOper.updateSaveArticle(item.saveArticleId, "", later, "", define.SavePostArticle_Status_Send, "misc.test"))
            updated = CType(DBOper.getSaveArticle(" where savearticleid = ?", item.saveArticleId)(0), SaveArticleItem)
            Assert.Equal("posted", updated.subject)
            Assert.Equal("posted body", updated.body)
            ' Neither update added a row: there are two saved articles in all.
            Assert.Equal(2, DBOper.getSaveArticle(Nothing).Count)
        Finally
            Thread.CurrentThread.CurrentCulture = saved
        End Try
    End Sub

    <Fact>
    Public Sub DeleteServerAndUnsubGroupRemoveTheirArticles()
        freshStore()
        Dim gone As Integer = newServer("gone")
        Dim kept As Integer = newServer("kept")
        Dim goneGroup As Integer = newGroup(gone, "misc.test")
        Dim keptGroup As Integer = newGroup(kept, "misc.test")
        Dim keptOther As Integer = newGroup(kept, "misc.demo")
        ' All articles share one timestamp, so only server and group decide what each delete
        ' removes.
        Dim now As DateTime = DateTime.Now
        newArticle(gone, goneGroup, "<g1@x.test>", now)
        newArticle(kept, keptGroup, "<k1@x.test>", now)
        newArticle(kept, keptGroup, "<k2@x.test>", now)
        newArticle(kept, keptOther, "<k3@x.test>", now)

        ' Deleting a server takes its groups and articles with it. The other server's three
        ' articles remain.
        Assert.True(DBOper.deleteServer(gone))
        Assert.Equal(0, DBOper.getServers(" where serverid = ?", gone).Count)
        Assert.Equal(0, DBOper.getGroups(" where serverid = ?", gone).Count)
        Assert.Equal(0, DBOper.getArticles(" where serverid = ?", gone).Count)
        Assert.Equal(1, DBOper.getServers(Nothing).Count)
        Assert.Equal(3, DBOper.getArticles(Nothing).Count)

        Assert.True(DBOper.updateGroupSubed(kept, "misc.test", True))
        ' The mark is set to a nonzero value first, to show that unsubGroup resets it to 0 as well
        ' as clearing subed.
        Assert.True(DBOper.updateGroupMaxSvrArticleId(4233, keptGroup))
        Assert.True(DBOper.unsubGroup(keptGroup))
        Dim g As GroupItem = CType(DBOper.getGroups(" where groupid = ?", keptGroup)(0), GroupItem)
        Assert.False(g.subed)
        Assert.Equal(0, g.maxSvrArticleId)
        ' Only keptGroup's two articles go. k3, in misc.demo on the same server, stays.
        Assert.Equal(0, DBOper.getArticles(" where groupid = ?", keptGroup).Count)
        Dim rest As ArrayList = DBOper.getArticles(Nothing)
        Assert.Equal(1, rest.Count)
        Assert.Equal("<k3@x.test>", CType(rest(0), ArticleItem).messageId)
    End Sub

    <Fact>
    Public Sub DeleteExpireArticleRemovesOnlyOlderArticles()
        freshStore()
        Dim svr As Integer = newServer("expire")
        Dim grp As Integer = newGroup(svr, "misc.test")
        ' With a 10-day expiry, articles 11 and 9 days old fall on either side of the cutoff.
        Config.instant.deleteArticeExpireDay = 10
        newArticle(svr, grp, "<old@x.test>", DateTime.Now.AddDays(-11))
        newArticle(svr, grp, "<recent@x.test>", DateTime.Now.AddDays(-9))

        ' With expiry switched off, deleteExpireArticle removes nothing.
        Config.instant.isDeleteExpireArticle = False
        Helper.deleteExpireArticle()
        Assert.Equal(2, DBOper.getArticles(Nothing).Count)

        Config.instant.isDeleteExpireArticle = True
        ' With expiry switched on, only the article 11 days old goes.
        Helper.deleteExpireArticle()
        Dim rest As ArrayList = DBOper.getArticles(Nothing)
        Assert.Equal(1, rest.Count)
        Assert.Equal("<recent@x.test>", CType(rest(0), ArticleItem).messageId)
    End Sub
End Class
